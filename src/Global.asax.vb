''' <summary>
''' The application class; holds the application's date format.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Public Const DateFormat As String = "dd/MM/yyyy"
End Class
