Imports System.Globalization
Imports System.IO
Imports System.Resources
Imports System.Web

Namespace WELNONOFRW.FRW.TTDeveloper

    ''' <summary>
    ''' Resource strings and XML helpers.
    ''' </summary>
    Public Class StrManip
        Private Shared ReadOnly Resources As New ResourceManager("WELNONOFRW.FRW.TTResources", GetType(StrManip).Assembly)

        ''' <summary>
        ''' The resource of that kind (CAPTION or MSG) and key in the language; Nothing when absent.
        ''' </summary>
        Public Function FNReadResource(ByVal Key As String, ByVal Lang As String, ByVal Kind As String) As String
            Dim Culture As CultureInfo = CultureInfo.InvariantCulture
            Try
                If Lang <> "" Then Culture = New CultureInfo(Lang)
            Catch ex As CultureNotFoundException
            End Try
            Return Resources.GetString(Kind & "_" & Key, Culture)
        End Function

        Public Function FnXMLToDS(ByVal Xml As String, ByVal Schema As String) As DataSet
            Dim ds As New DataSet
            If Schema <> "" Then ds.ReadXmlSchema(New StringReader(Schema))
            If Xml <> "" Then ds.ReadXml(New StringReader(Xml))
            Return ds
        End Function
    End Class

    ''' <summary>
    ''' Encodes free text for the message, and back.
    ''' </summary>
    Public Class Encoder
        Public Function Encode(ByVal Text As String) As String
            Return HttpUtility.HtmlEncode(Text)
        End Function

        Public Function Decode(ByVal Text As String) As String
            Return HttpUtility.HtmlDecode(Text)
        End Function
    End Class

End Namespace
