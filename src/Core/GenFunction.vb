Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Helpers the pages share: client scripts, the session check, dates and the error log.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>
        ''' Registers a script for the page; with onStartup it runs after the form's controls,
        ''' otherwise it is written ahead of them. Works for full and async postbacks.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal onStartup As Boolean)
            If onStartup Then
                ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
            Else
                ScriptManager.RegisterClientScriptBlock(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
            End If
        End Sub

        ''' <summary>
        ''' Sends a request with no signed-in user to the sign-in page, which returns to this URL.
        ''' </summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), True)
            End If
        End Sub

        Public Function ConvertToDate(ByVal text As String, ByRef value As DateTime, ByVal format As String) As Boolean
            Return DateTime.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
        End Function

        Public Function GetDateString(ByVal value As DateTime, ByVal format As String) As String
            Return value.ToString(format)
        End Function

        Public Function GetClientIPAddress() As String
            Return HttpContext.Current.Request.UserHostAddress
        End Function

        ''' <summary>
        ''' Appends the message and the exception to App_Data\ErrorLog.txt.
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal moduleName As String, ByVal userCode As String)
            Dim logFolder As String = HttpContext.Current.Server.MapPath("~/App_Data")
            Directory.CreateDirectory(logFolder)
            File.AppendAllText(Path.Combine(logFolder, "ErrorLog.txt"),
                               DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " " & moduleName & " " & userCode & " " & message &
                               Environment.NewLine & Convert.ToString(ex) & Environment.NewLine)
        End Sub
    End Class
End Namespace
