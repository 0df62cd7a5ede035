Imports System.Xml

Partial Public Class chartCLs
    ''' <summary>
    ''' Applies a chart option's font node to an OWC font. Like the other chart option nodes, each
    ''' attribute is named after the property it sets (Name, Size, Bold, Italic, Color ...); an
    ''' absent one keeps the default.
    ''' </summary>
    Private Shared Sub setFont(ByVal objfont As OWC.OWCFont, ByVal fontNode As XmlNode)
        Dim a As XmlAttribute
        For Each a In fontNode.Attributes
            CallByName(objfont, a.Name, CallType.Let, a.Value)
        Next
    End Sub
End Class
