Namespace ASP
''' <summary>
''' The application class, as a Global.asax compiles to. The application has no events of its own;
''' bin/global.asax.compiled maps /global.asax to this class.
''' </summary>
Public Class global_asax
    Inherits System.Web.HttpApplication
End Class
End Namespace
