' Sign-in stand-in (not the bank's sign-in service), served as /UI_login.aspx: a user id of the Users
' table fills the session values the screens read, and the page lists the screens the role may open.
Imports System.Web
Imports System.Web.SessionState

Namespace WELNONO.DAL_WELNONO
    Public Class StubLogin
        Implements IHttpHandler, IRequiresSessionState

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(ByVal Context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim Session As HttpSessionState = Context.Session
            Dim UsrId As String = UCase(Trim(Context.Request("usr")))
            Dim Html As New System.Text.StringBuilder("<html><head><title>Sign in</title></head><body><h1>Sign in</h1>")
            Dim User As DataRow = Find("Users", "UsrId", UsrId)
            If UsrId <> "" And IsNothing(User) Then Html.Append("<p id=""msg"">Unknown user</p>")
            If Not IsNothing(User) Then
                Session.Clear()
                For Each Pair As String() In {({"evUsrId", "UsrId"}), ({"evJobRole", "JobRole"}), ({"evBrId", "BrId"}), ({"evBrName", "BrName"}), ({"evBnkName", "BnkName"}), ({"evCmpName", "CmpName"}), ({"evBusnsDt", "BusnsDt"}), ({"evBrCyId", "BrCyId"}), ({"evBrDefLangId", "LangId"}), ({"evUsrBrwLang", "LangId"}), ({"evPrdDesc", "PrdDesc"})}
                    Session(Pair(0)) = User(Pair(1))
                Next
                Session("evLogDt") = Now.ToString(DateFormat)
                Session("evLogTime") = Now.ToString("HH:mm:ss")
            End If
            If IsNothing(Session("evUsrId")) Then
                Html.Append("<form method=""get"" action=""/UI_login.aspx""><input name=""usr"" /><input type=""submit"" value=""Sign in"" /></form>")
            Else
                Html.Append("<p id=""user"">" & HttpUtility.HtmlEncode(Session("evUsrId") & " [" & Session("evJobRole") & "]") & "</p><ul>")
                For Each Menu As DataRow In Data.Tables("Menus").Rows
                    If Menu("ScrId") <> "" AndAlso Not IsNothing(Find("Rights", "JobRole", Session("evJobRole"), "ScrId", Menu("ScrId"))) Then
                        Dim Link As String = ScreenUrl(Menu)
                        Html.Append("<li><a href=""" & HttpUtility.HtmlAttributeEncode(Link) & """>" & HttpUtility.HtmlEncode(Menu("MenuPath")) & "</a></li>")
                    End If
                Next
                Html.Append("</ul><form method=""get"" action=""/UI_login.aspx""><input name=""usr"" /><input type=""submit"" value=""Sign in as another user"" /></form>")
            End If
            Context.Response.ContentType = "text/html"
            Context.Response.Write(Html.ToString() & "</body></html>")
        End Sub
    End Class
End Namespace
