''' <summary>
''' Stand-in for the hospital's sign-in service, not the real one: it checks no password. Given a
''' user code and a hospital code, by its form or the query, it signs the session in as that user at
''' that hospital, Session("UserCode") and Session("HoCode"), and returns to ReturnUrl.
''' </summary>
Public Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Not String.IsNullOrEmpty(Request("UserCode")) AndAlso Not String.IsNullOrEmpty(Request("HoCode")) Then
            Session("UserCode") = Request("UserCode").Trim
            Session("HoCode") = Request("HoCode").Trim
            Dim returnUrl As String = Request("ReturnUrl")
            Response.Redirect(If(String.IsNullOrEmpty(returnUrl), "~/Common/PatientMessages.aspx?Pt_No=P0001", returnUrl))
        End If
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        writer.Write("<!DOCTYPE html><html><head><title>Sign in</title></head><body><form method=""get"">" &
                     "<p>Sign-in stand-in. User code <input name=""UserCode"" value=""U01"" /> Hospital code " &
                     "<input name=""HoCode"" value=""H1"" /> <input type=""hidden"" name=""ReturnUrl"" value=""" &
                     HttpUtility.HtmlAttributeEncode(Request("ReturnUrl")) & """ /><button type=""submit"">Sign in</button></p>" &
                     "</form></body></html>")
    End Sub
End Class
