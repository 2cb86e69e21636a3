''' <summary>
''' Stand-in for the hospital system's sign-in, which is not part of this page: a plain form that
''' asks for a user code and a hospital code, with no password, puts them into Session("UserCode")
''' and Session("HoCode") and goes back to the page it was sent from (ReturnUrl).
''' </summary>
Public Class SignInHandler
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim returnUrl As String = context.Request("ReturnUrl")
        If context.Request.HttpMethod = "POST" AndAlso context.Request.Form("UserCode") <> "" Then
            context.Session("UserCode") = context.Request.Form("UserCode")
            context.Session("HoCode") = context.Request.Form("HoCode")
            If returnUrl <> "" Then
                context.Response.Redirect(returnUrl, False)
                Return
            End If
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE html><html><head><title>Sign in</title></head><body><form method=""post"">" &
            "<input type=""hidden"" name=""ReturnUrl"" value=""" & HttpUtility.HtmlAttributeEncode(returnUrl) & """ />" &
            "<p>Signed in as: " & HttpUtility.HtmlEncode(context.Session("UserCode")) & "</p>" &
            "<p><label>User code <input name=""UserCode"" /></label></p>" &
            "<p><label>Hospital code <input name=""HoCode"" value=""H01"" /></label></p>" &
            "<p><button type=""submit"">Sign in</button></p></form></body></html>")
    End Sub

End Class
