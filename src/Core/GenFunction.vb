Imports System.Configuration
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' Helpers of the hospital system's pages: the session check, client script and the error
    ''' log.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>
        ''' Sends a request with no signed-in hospital to the sign-in page named by the
        ''' SignInUrl setting.
        ''' </summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("HoCode") Is Nothing Then
                context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl"), True)
            End If
        End Sub

        ''' <summary>
        ''' Runs the script in the browser once the page has loaded. The ScriptManager sends it on
        ''' a full load and after a partial postback alike, so either kind of request may call
        ''' this whatever it passes as isPostBackScript.
        ''' </summary>
        Public Sub RunScript(page As Page, script As String, isPostBackScript As Boolean)
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
        End Sub

        ''' <summary>
        ''' Appends the message and the exception to the log file named by the LogFile setting.
        ''' </summary>
        Public Sub AddToLogFile(message As String, ex As Exception, userId As String, screen As String)
            Dim logFile As String = HttpContext.Current.Server.MapPath(ConfigurationManager.AppSettings("LogFile"))
            Directory.CreateDirectory(Path.GetDirectoryName(logFile))
            File.AppendAllText(logFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2} {3}{4}{5}{4}", DateTime.Now, userId, screen, message, Environment.NewLine, ex))
        End Sub

    End Class

End Namespace
