Imports System.Web.SessionState

''' <summary>
''' Stand-in for the hospital system's sign-in page Login.aspx, which is not part of this code and is
''' registered in its place in src/Web.config. It checks no password: the user id given in the form or
''' the query goes into the session key that GenFunction.CheckSession reads, then back to ReturnUrl.
''' </summary>
Public Class LoginStub
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim userId As String = context.Request("UserId")
        If String.IsNullOrEmpty(userId) Then
            context.Response.Write("<form method=""post"">User id <input name=""UserId""> <button>Sign in</button></form>")
        Else
            context.Session("UserId") = userId
            context.Response.Redirect(If(context.Request.QueryString("ReturnUrl"), "IPBillingSearch.aspx"))
        End If
    End Sub
End Class
