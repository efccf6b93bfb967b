''' <summary>
''' Registers one default route at start, so a bare URL reaches CustomField's Index action.
''' </summary>
Public Class MvcApplication
    Inherits Web.HttpApplication

    Sub Application_Start()
        Web.Routing.RouteTable.Routes.MapRoute("Default", "{controller}/{action}/{id}", New With {.controller = "CustomField", .action = "Index", .id = UrlParameter.Optional})
    End Sub
End Class
