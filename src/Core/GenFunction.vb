Imports System.Globalization
Imports System.IO
Imports System.Web.Hosting
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>Helpers shared by the pages: the sign-in checks, date parsing, start-up scripts and the error log.</summary>
    Public Class GenFunction

        ''' <summary>Sends a request without a signed-in user (Session("UserCode")) to the sign-in page.</summary>
        Public Sub CheckSession()
            RedirectToLoginWithout("UserCode")
        End Sub

        ''' <summary>The TV module's check: sends a request without a location (Session("HoCode")) to the sign-in page.</summary>
        Public Sub CheckTVSession()
            RedirectToLoginWithout("HoCode")
        End Sub

        Private Sub RedirectToLoginWithout(key As String)
            Dim context As HttpContext = HttpContext.Current
            If context.Session(key) Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>Parses text written exactly in the format into result; False when it is not.</summary>
        Public Function ConvertToDate(text As String, ByRef result As Date, format As String) As Boolean
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, result)
        End Function

        ''' <summary>Registers the script to run when the response loads, under a key of its own so that every call's script runs:
        ''' through the ScriptManager (full and partial postbacks) when viaScriptManager, else through the page's ClientScript.</summary>
        Public Sub RunScript(page As Page, script As String, viaScriptManager As Boolean)
            Dim key As String = Guid.NewGuid().ToString()
            If viaScriptManager Then
                ScriptManager.RegisterStartupScript(page, page.GetType(), key, script, True)
            Else
                page.ClientScript.RegisterStartupScript(page.GetType(), key, script, True)
            End If
        End Sub

        ''' <summary>Appends a dated entry to the log file named by the appSetting ErrorLogPath.</summary>
        Public Sub AddToLogFile(message As String, ex As Exception, extra1 As String, extra2 As String)
            Dim path As String = HostingEnvironment.MapPath(Configuration.ConfigurationManager.AppSettings("ErrorLogPath"))
            File.AppendAllText(path, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}{3}{2}{4} {5}{2}", Date.Now, message, Environment.NewLine, ex, extra1, extra2))
        End Sub
    End Class
End Namespace
