' Serializable value type that carries one book's template and lock bytes, input variables, print
' settings, properties, and row and column lists.
Imports System.Web.UI.WebControls

<Serializable()> Public Structure BookData
    Dim TpXml() As Byte
    Dim LockArea() As Byte
    Dim InputVars As String
    Dim ArrV As ArrayList
    Dim printProp As Byte()
    Dim thisBook As BookProp
    Dim rowsHidden As ArrayList
    Dim rowsNotStd As ArrayList
    Dim rowsStd As ArrayList

    Dim colsHidden As ArrayList
End Structure
