Imports System.Web

Namespace WELNONOFRW.FRW.TTErrorHandler

    ''' <summary>
    ''' Logs exceptions to the server's error output.
    ''' </summary>
    Public Class ExceptionManager
        Public Shared Sub Publish(ByVal ex As Exception)
            Console.Error.WriteLine("[" & Now.ToString("s") & "] " & ex.ToString())
        End Sub
    End Class

    ''' <summary>
    ''' Builds the text that /Includes/TTErrPage.aspx shows.
    ''' </summary>
    Public Class TTException
        Public Shared Function GetErrMsg(ByVal Number As Integer, ByVal Description As String, ByVal Lang As String, ByVal ex As Exception) As String
            Return "Error " & Number & ": " & Description & " (" & ex.GetType().Name & ")"
        End Function
    End Class

    Public Class ErrorHandler
    End Class

End Namespace
