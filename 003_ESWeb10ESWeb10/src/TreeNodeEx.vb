' Tree node whose rendered element calls the page script nodeClicked(this) when clicked.
Imports System.Web.UI.WebControls

Public Class TreeNodeEx
    Inherits TreeNode

    Protected Overloads Overrides Sub RenderPreText(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' Added before the base call, so it lands on the next tag the writer opens.
        writer.AddAttribute("onclick", "nodeClicked(this);")
        MyBase.RenderPreText(writer)
    End Sub
End Class
