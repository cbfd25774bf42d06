Imports System.IO
Imports System.Security

Namespace WELNONOFRW.FRW.TTXMLMessage

    ''' <summary>
    ''' The message to and from the back end:
    ''' &lt;MESSAGE&gt;&lt;ENTITY&gt;…&lt;/ENTITY&gt;&lt;DETAIL&gt;…&lt;/DETAIL&gt;&lt;ERRMSG&gt;…&lt;/ERRMSG&gt;&lt;/MESSAGE&gt;.
    ''' </summary>
    Public Class clsXMLMessage

        ''' <summary>
        ''' One ENTITY element per entry of ColnEntVar (its NAME, its INNERTEXT), the DETAIL of dsFlds,
        ''' then StrErrMsg.
        ''' </summary>
        Public Function FuncSetXMLString(ByVal ColnEntVar() As Collection, ByVal dsFlds As DataSet, ByVal StrErrMsg As String) As String
            Dim Entity As New System.Text.StringBuilder("<MESSAGE><ENTITY>")
            For Each Item As Collection In ColnEntVar
                Dim Text As String = ""
                If Not IsNothing(Item("INNERTEXT")) Then Text = Item("INNERTEXT").ToString()
                Entity.Append("<" & Item("NAME") & ">" & SecurityElement.Escape(Text) & "</" & Item("NAME") & ">")
            Next
            Entity.Append("</ENTITY>")
            If Not IsNothing(dsFlds) Then Entity.Append(dsFlds.GetXml())
            Return Entity.ToString() & StrErrMsg & "</MESSAGE>"
        End Function

        ''' <summary>
        ''' Writes each ENTITY element of the reply's MESSAGE into the ColnEntVar entry of that NAME,
        ''' replaces dsFlds with the DETAIL read under the schema, and returns the ERRMSG element in
        ''' StrRtnErrMsg.
        ''' </summary>
        Public Sub FuncGetXMLString(ByVal Reply As String, ByRef ColnEntVar() As Collection, ByRef dsFlds As DataSet, ByRef StrRtnErrMsg As String, ByVal StrDetXmlSchema As String)
            Dim Doc As New XmlDocument
            Doc.XmlResolver = Nothing
            Doc.LoadXml(Reply)
            For Each Node As XmlNode In Doc.SelectNodes("MESSAGE/ENTITY/*")
                For Each Item As Collection In ColnEntVar
                    If Item("NAME") = Node.Name Then
                        Item.Remove("INNERTEXT")
                        Item.Add(Node.InnerText, "INNERTEXT")
                    End If
                Next
            Next
            Dim Detail As XmlNode = Doc.SelectSingleNode("MESSAGE/DETAIL")
            If Not IsNothing(Detail) Then
                Dim ds As New DataSet
                If StrDetXmlSchema <> "" Then ds.ReadXmlSchema(New StringReader(StrDetXmlSchema))
                ds.ReadXml(New StringReader(Detail.OuterXml), If(StrDetXmlSchema <> "", XmlReadMode.IgnoreSchema, XmlReadMode.Auto))
                dsFlds = ds
            End If
            Dim ErrMsg As XmlNode = Doc.SelectSingleNode("MESSAGE/ERRMSG")
            StrRtnErrMsg = If(IsNothing(ErrMsg), "<ERRMSG></ERRMSG>", ErrMsg.OuterXml)
        End Sub
    End Class

End Namespace
