' Runs the page's component setup during Init; if that throws, it logs the exception and sends the
' user to a shared error page, with the message kept in session.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports TTDateWeb.TTControl
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports TTtext.FRW
Imports System.Web.Caching
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports OM_ARC.Models
Imports OM_ARC.BO
Imports OM_ARC.ARC
Namespace WELNONO
Partial Public Class UL_OTSDetail_Add
    Inherits System.Web.UI.Page

    '*Variable Declarations


#Region "Members"

#Region "Controls"



#End Region
#End Region

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            'TTErrorHandler
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message goes into session before the redirect because the error page is a
            ' separate request and can only read it from there.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub
End Class
End Namespace
