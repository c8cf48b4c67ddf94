Imports System.Web
Imports System.Web.UI

Namespace ASP
    ''' <summary>
    ''' Stand-in for the hospital system's sign-in page, at ~/Login.aspx where CheckSession sends
    ''' a request with no signed-in user. It takes a user code (no password), looks the user up,
    ''' fills Session UserCode, UserName and HoCode and returns to ReturnUrl.
    ''' </summary>
    Public Class login_aspx
        Inherits Page
        Implements System.Web.SessionState.IRequiresSessionState

        Private _Message As String = ""

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim userCode As String = Request.Form("UserCode")
            If userCode Is Nothing Then Return
            Dim dt As DataTable = DataAccess.GetTable("SELECT us_code, usc_name, ho_code FROM users WHERE us_code = @p0", userCode.Trim.ToUpper)
            If dt.Rows.Count = 0 Then
                _Message = "Unknown user code"
                Return
            End If
            Session("UserCode") = dt.Rows(0)("us_code")
            Session("UserName") = dt.Rows(0)("usc_name")
            Session("HoCode") = dt.Rows(0)("ho_code")
            Response.Redirect(If(Request.QueryString("ReturnUrl"), "~/OP/VisitClosePendingList.aspx"))
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<!DOCTYPE html><html><head><title>Sign in</title></head><body><form method=""post"">" &
                         "<p>Sign-in stand-in: enter a user code.</p><input type=""text"" name=""UserCode"" autofocus />" &
                         " <button type=""submit"">Sign in</button><p>" & HttpUtility.HtmlEncode(_Message) & "</p></form></body></html>")
        End Sub
    End Class
End Namespace
