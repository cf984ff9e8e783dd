' ASP.global_asax: the application class that the designer files name (Global.ASP.global_asax) for
' their ApplicationInstance property. The site has no Global.asax code of its own; this is a plain
' HttpApplication under that name.
Namespace Global.ASP
    Public Class global_asax
        Inherits System.Web.HttpApplication
    End Class
End Namespace
