' Stand-in for the two Telerik UI for ASP.NET AJAX controls the page uses; no registry serves that suite.
Namespace Telerik.Web.UI

    ' Renders its children, code blocks included, where a plain head could not hold them.
    Public Class RadCodeBlock
        Inherits System.Web.UI.Control
    End Class

    ' The page's script manager, which asp:Timer needs.
    Public Class RadScriptManager
        Inherits System.Web.UI.ScriptManager
    End Class

End Namespace
