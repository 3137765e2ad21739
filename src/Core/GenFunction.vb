Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>General functions of the collection pages: session check, client scripts, error log and dates.</summary>
    Public Class GenFunction

        Private Shared ReadOnly LogLock As New Object

        ''' <summary>Sends a request that has no signed-in user to the sign-in page, which returns to this page.</summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                ' No thread abort (Response.End): the page would log it, and Mono renders the page after it. The page renders nothing.
                context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), False)
                DirectCast(context.CurrentHandler, Page).Visible = False
                context.ApplicationInstance.CompleteRequest()
            End If
        End Sub

        ''' <summary>Registers a script through the ScriptManager, so that it runs after a full and a partial postback.</summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTag As Boolean)
            If addScriptTag Then script = "$(document).ready(function() {   " & script & "});"
            ScriptManager.RegisterClientScriptBlock(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub

        ''' <summary>Appends the time, the message and the exception to the site's log file.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal exception As Exception, ByVal moduleName As String, ByVal formName As String)
            Dim path As String = HostingEnvironment.MapPath(ConfigurationManager.AppSettings("LogFile"))
            SyncLock LogLock
                File.AppendAllText(path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine & exception.ToString() & Environment.NewLine)
            End SyncLock
        End Sub

        ''' <summary>Reads the text in the given format into the date; False when it is no such date.</summary>
        Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function

    End Class

End Namespace
