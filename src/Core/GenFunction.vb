Imports System.IO

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' General functions of the pages: the sign-in check, the error log and client scripts.
    ''' </summary>
    Public Class GenFunction
        ''' <summary>Sends a request without a signed-in user to the sign-in page, which returns here.</summary>
        Public Sub CheckSession()
            Dim context = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>Appends message and ex to App_Data/ErrorLog.txt; a failure to write is ignored.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception)
            Try
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App_Data", "ErrorLog.txt"),
                                   Date.Now.ToString("yyyy-MM-dd HH:mm:ss ") & message & vbLf & ex.ToString() & vbLf)
            Catch
            End Try
        End Sub

        ''' <summary>Registers script on page; with addScriptTag it runs when the document is ready.</summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, Optional ByVal addScriptTag As Boolean = False)
            If (addScriptTag) Then
                script = "$(document).ready(function() {   " + script + "});"
            End If
            ScriptManager.RegisterClientScriptBlock(page, page.GetType, Date.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), script, True)
        End Sub
    End Class
End Namespace
