' Collects sort keys as pairs of a field value of type T and a descending flag. They are kept in
' the order added and reached by zero-based index.
Imports ESCommon

Namespace SeldaNix
''' <summary>
''' 排序，一些集合查询的时候使用
''' </summary>
''' <typeparam name="T">排序使用的字段枚举类型</typeparam>
Public Class BoOrderBys(Of T)

    Public Structure BoOrderBy
        Public orderByFld As T
        Public isDesc As Boolean

        Public Sub New(orderByFld As T, isDesc As Boolean)
            Me.orderByFld = orderByFld
            Me.isDesc = isDesc
        End Sub

    End Structure

#Region "Bo OrderBys"
    Private m_lstOrderBy As New List(Of BoOrderBy)
    Public ReadOnly Property count As Integer
        Get
            Return m_lstOrderBy.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(idxBaseZero As Integer) As BoOrderBy
        Get
            Return m_lstOrderBy(idxBaseZero)
        End Get
    End Property

    Public Sub Clear()
        m_lstOrderBy.Clear()
    End Sub

    ''' <summary>
    ''' isDesc defaults to False, so a key added with only a field is ascending. Adding the same
    ''' field twice keeps both entries.
    ''' </summary>
    Public Sub Add(orderByFld As T, Optional isDesc As Boolean = False)

        m_lstOrderBy.Add(New BoOrderBy(orderByFld, isDesc))

    End Sub

    ''' <summary>
    ''' Later entries shift down by one. An index outside 0 to count-1 makes List.RemoveAt throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Remove(idxBaseZero As Integer)

        m_lstOrderBy.RemoveAt(idxBaseZero)

    End Sub
#End Region

End Class
End Namespace
