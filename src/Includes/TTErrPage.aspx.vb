''' <summary>
''' Shows the text that the failing page left in Session("TTErrMsg").
''' </summary>
Public Class TTErrPage
    Inherits System.Web.UI.Page

    Protected WithEvents LblErrMsg As Label

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        LblErrMsg.Text = HttpUtility.HtmlEncode(Session("TTErrMsg"))
    End Sub
End Class
