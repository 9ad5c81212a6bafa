' Stand-in for the hospital system's CRM sign-in. It checks no password: it takes UserCode,
' UserName and HoCode from its query string into the session and sends the browser to the
' New Ticket page. Without them it shows a form that asks for them.
Imports System.Web
Imports System.Web.SessionState

Public Class CRMLogin
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim query As Specialized.NameValueCollection = context.Request.QueryString
        If Not String.IsNullOrEmpty(query("UserCode")) Then
            context.Session("UserCode") = query("UserCode")
            context.Session("UserName") = query("UserName")
            context.Session("HoCode") = query("HoCode")
            context.Response.Redirect("~/CRM/CRMNewTicket.aspx", False)
            Return
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE html><html><head><title>CRM sign-in</title></head><body><form method=""get"">" &
            "<p>User code <input name=""UserCode"" /></p><p>User name <input name=""UserName"" /></p>" &
            "<p>Hospital code <input name=""HoCode"" /></p><p><input type=""submit"" value=""Sign in"" /></p></form></body></html>")
    End Sub
End Class
