' Stand-in for the commercial Telerik control suite (not served by any registry): only the controls and
' members that the Temporary Pin Code page uses, on top of ASP.NET's own controls.
Namespace Telerik.Web.UI

    ''' <summary>Holds the head's content; plain child controls here.</summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

    ''' <summary>The page's script manager, which the System.Web.UI.Timer controls need.</summary>
    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class RadAjaxManager
        Inherits Control

        ''' <summary>Shows the message in a browser alert once the page has loaded.</summary>
        Public Sub Alert(ByVal message As String)
            Page.ClientScript.RegisterStartupScript(GetType(RadAjaxManager), "Alert", "alert(" & HttpUtility.JavaScriptStringEncode(message, True) & ");", True)
        End Sub
    End Class

End Namespace
