Namespace ASP

    ''' <summary>The site's application class, as ASP.NET's precompiler makes it of the site's Global.asax.</summary>
    Public Class global_asax
        Inherits Global.System.Web.HttpApplication
    End Class

End Namespace
