Namespace ASP
    ' The application class that the page's designer names in ApplicationInstance. There is no
    ' Global.asax: Mono cannot compile one that inherits this name.
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
