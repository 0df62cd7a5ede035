' Collects filter conditions as pairs of a field value of type T and an object value. They are
' kept in the order added and reached by zero-based index, and duplicates and Nothing values are
' stored as given.
Imports ESCommon

Namespace SeldaNix
''' <summary>
''' 过滤条件，一些集合查询的时候使用
''' </summary>
''' <typeparam name="T">过滤条件所使用的字段枚举</typeparam>
Public Class BoFilters(Of T)

    ''' <summary>
    ''' Item returns this structure by value, so changing the fields of a returned copy leaves the
    ''' stored filter unchanged; to change one, use Remove and then Add.
    ''' </summary>
    Public Structure BoFilter
        Public filterType As T
        Public Value As Object

        Public Sub New(filterType As T, v As Object)
            Me.filterType = filterType
            Me.Value = v
        End Sub

    End Structure

#Region "Bo Filters"
    Private m_lstFilters As New List(Of BoFilter)
    Public ReadOnly Property count As Integer
        Get
            Return m_lstFilters.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(idxBaseZero As Integer) As BoFilter
        Get
            Return m_lstFilters(idxBaseZero)
        End Get
    End Property

    Public Sub Clear()
        m_lstFilters.Clear()
    End Sub

    Public Sub Add(filterType As T, v As Object)

        m_lstFilters.Add(New BoFilter(filterType, v))

    End Sub

    Public Sub Remove(idxBaseZero As Integer)

        m_lstFilters.RemoveAt(idxBaseZero)

    End Sub
#End Region

End Class
End Namespace
