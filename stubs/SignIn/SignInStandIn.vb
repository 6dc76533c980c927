' Stand-in for the hospital system's sign-in, which is not part of this page. Built into src/bin
' by stubs/serve, it joins the site on its own and answers ~/Login.aspx: it puts a stand-in user
' into the session and sends the browser back to ReturnUrl. It checks no password.
<Assembly: PreApplicationStartMethod(GetType(SignInStandIn), "Start")>

Public Class SignInStandIn
    Implements IHttpModule, IHttpHandler, IRequiresSessionState

    Public Shared Sub Start()
        HttpApplication.RegisterModule(GetType(SignInStandIn))
    End Sub

    Public Sub Init(ByVal app As HttpApplication) Implements IHttpModule.Init
        AddHandler app.PostResolveRequestCache,
            Sub(sender, e)
                Dim Context As HttpContext = CType(sender, HttpApplication).Context
                If Context.Request.Path.EndsWith("/Login.aspx", StringComparison.OrdinalIgnoreCase) Then Context.RemapHandler(Me)
            End Sub
    End Sub

    Public Sub ProcessRequest(ByVal Context As HttpContext) Implements IHttpHandler.ProcessRequest
        Context.Session("UserID") = "standin"
        Context.Response.Redirect(If(Context.Request.QueryString("ReturnUrl"), "~/"), False)
    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
