' Stand-in for the Telerik.Web.UI control library: only the controls that the error page uses,
' built on the ASP.NET controls that do the same work.
Imports System.Web.UI

Namespace Telerik.Web.UI

    ''' <summary>
    ''' ASP.NET AJAX's script manager: it puts the client framework on the page, which calls
    ''' pageLoad, and holds the partial postback timeout.
    ''' </summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    ''' <summary>
    ''' Renders its children in a div with its width, height and CSS class.
    ''' </summary>
    Public Class RadAjaxPanel
        Inherits WebControls.Panel
    End Class

    ''' <summary>
    ''' Renders its children as they are.
    ''' </summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

End Namespace
