Partial Public Class errWindow
    ''' <summary>
    ''' The error numbers publicCls shows through errDebug when binding a drop-down list or a grid
    ''' header fails.
    ''' </summary>
    Public Enum ErrorType
        DropListDataBind = 1
        DropListSetVal
        DropListDataBindByItemList
        SetGridHeader
    End Enum
End Class
