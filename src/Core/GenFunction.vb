Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Sysatro.CAS.Core
    Public Class GenFunction
        ''' <summary>Where a request without a CRM session is sent.</summary>
        Public Const SignInPage As String = "~/CRMLogin.aspx"

        Public Sub CheckCRMSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect(SignInPage, False)
                ' Under Mono the page goes on rendering after Response.End: the redirect goes out
                ' now, and nothing after it.
                context.Response.Flush()
                context.Response.SuppressContent = True
                context.Response.End()
            End If
        End Sub

        ''' <summary>
        ''' Runs the script in the browser after this response, full or partial postback alike.
        ''' afterLoad True runs it once the form's controls are in place (a startup script),
        ''' False as soon as the form opens. Each distinct script of a request runs in its turn.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal afterLoad As Boolean)
            If afterLoad Then
                ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
            Else
                ScriptManager.RegisterClientScriptBlock(page, page.GetType(), script, script, True)
            End If
        End Sub

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userCode As String, ByVal moduleName As String)
            Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App_Data")
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "CRM.log"),
                               Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & vbCrLf & If(ex Is Nothing, "", ex.ToString() & vbCrLf))
        End Sub

        Public Function ConvertToDate(ByVal value As String, ByRef result As DateTime, ByVal format As String) As Boolean
            Return DateTime.TryParseExact(value, format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function

        Public Function GetDateString(ByVal value As DateTime, ByVal format As String) As String
            Return value.ToString(format, CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
