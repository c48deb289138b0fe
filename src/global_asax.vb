Namespace ASP

    ' The site's application class, which the pages' ApplicationInstance property names.
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class

End Namespace
