Imports System.Web

Public Class Global_asax
    Inherits HttpApplication

    ' The values the pages read from Application: the resource texts, the colours of grid
    ' headers, sheet tabs and menu titles, the page size of lists, and the CSS files being written.
    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        Application("RM") = Resources.res.ResourceManager
        Application("thBgColor") = "LightSteelBlue"
        Application("waBgColor") = "White"
        Application("focusColor") = "Navy"
        Application("pageSize") = 20
        Application("WritingCssFiles") = Hashtable.Synchronized(New Hashtable)
    End Sub
End Class
