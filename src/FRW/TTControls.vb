Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Web

Namespace TTDateWeb.TTControl
    ''' <summary>
    ''' A date text box. Its input has the client id and name &lt;ID&gt;_TEXT.
    ''' </summary>
    Public Class TTDateWeb
        Inherits WebControl
        Implements IPostBackDataHandler

        ''' <summary>
        ''' The value is kept in ViewState so it survives postbacks. An unset value reads as "".
        ''' </summary>
        Public Property Text As String
            Get
                Return If(ViewState("Text"), "")
            End Get
            Set(ByVal value As String)
                ViewState("Text") = value
            End Set
        End Property

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            ' Registering makes the page call LoadPostData on every postback. Without it the page
            ' would not call it, because the input is posted as UniqueID & "_TEXT", not UniqueID.
            Page.RegisterRequiresPostBack(Me)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "text")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_TEXT")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID & "_TEXT")
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Text)
            ' The placeholder shows the date format in lower case, e.g. "dd/MM/yyyy" becomes
            ' "dd/mm/yyyy".
            writer.AddAttribute("placeholder", LCase(Global_asax.DateFormat))
            If Not Enabled Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        End Sub

        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim Posted As String = postCollection(UniqueID & "_TEXT")
            ' A missing field or a disabled control leaves Text as it was.
            If IsNothing(Posted) Or Not Enabled Then Return False
            Text = Posted
            ' This always returns False, so RaisePostDataChangedEvent is never called for this
            ' control.
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class
End Namespace

Namespace TTtext.FRW
    ''' <summary>
    ''' A text box whose value can be read as a number.
    ''' </summary>
    Public Class TTtext
        Inherits TextBox

        ''' <summary>
        ''' The text as Double; 0 when it is empty or no number.
        ''' </summary>
        Public ReadOnly Property NumericValue As Double
            Get
                Dim Value As Double
                ' With the invariant culture and thousands allowed, "1,234.5" gives 1234.5. On
                ' failure TryParse sets Value to 0, which is returned.
                Double.TryParse(Text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, Value)
                Return Value
            End Get
        End Property
    End Class
End Namespace
