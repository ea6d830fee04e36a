' Stand-in for the hospital's sign-in, which is not part of this code: Login.aspx (mapped in Web.config)
' puts UserCode, HoCode and phcode from its query string into the session and redirects to ReturnUrl.
Public Class Login
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        For Each key As String In {"UserCode", "HoCode", "phcode"}
            If context.Request.QueryString(key) IsNot Nothing Then context.Session(key) = context.Request.QueryString(key)
        Next
        context.Response.Redirect(If(context.Request.QueryString("ReturnUrl"), "~/tvpharmacydispensing.aspx"), False)
    End Sub
End Class
