''' <summary>
''' Shared width constants for checkbox and pop-up button grid columns.
''' </summary>
Public Class gridConst
    Public Const cstColWidthChkBox As Integer = 30
    Public Const cstColWidthPopButton As Integer = 120

End Class
