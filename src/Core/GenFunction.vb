Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>What every page of the system shares: the session check, dates, the log file and scripts.</summary>
    Public Class GenFunction

        Private Shared ReadOnly LogLock As New Object

        ''' <summary>With no signed-in user, sends the request to web.config's SignInPage, with the way back.</summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing OrElse context.Session("UserCode").ToString() = "" Then
                context.Response.Redirect(VirtualPathUtility.ToAbsolute(ConfigurationManager.AppSettings("SignInPage")) & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>Reads text written in the given format into result.</summary>
        Public Sub ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String)
            result = Date.ParseExact(text, format, CultureInfo.InvariantCulture)
        End Sub

        ''' <summary>Appends the time, the message and the exception to web.config's LogFile.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal formName As String)
            Dim path As String = HostingEnvironment.MapPath(ConfigurationManager.AppSettings("LogFile"))
            SyncLock LogLock
                Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
                File.AppendAllText(path, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & userCode & formName & message & vbCrLf & ex.ToString() & vbCrLf)
            End SyncLock
        End Sub

        ''' <summary>Registers the script on the page; addScriptTag runs it once the document is ready.</summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTag As Boolean)
            If addScriptTag Then
                script = "$(document).ready(function() {   " & script & "});"
            End If
            ScriptManager.RegisterClientScriptBlock(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub

    End Class
End Namespace
