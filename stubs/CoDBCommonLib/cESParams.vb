' Stand-in for CoDBCommonLib's cESParams: indexed, named, typed values. Setting an index that the
' current row already holds starts a new row, which InsertTable writes as one more record.
Public Class cESParams
    Public Class Param
        Public Name As String
        Public Value As Object
        Public IsNull As Boolean
        Public IsExpression As Boolean
        Public Op As String
    End Class

    Private ReadOnly m_rows As New List(Of SortedDictionary(Of Integer, Param))

    Public Sub SetInt(idx As Integer, name As String, value As Integer, Optional isNull As Boolean = False, Optional op As String = "")
        Put(idx, New Param With {.Name = name, .Value = value, .IsNull = isNull, .Op = op})
    End Sub

    Public Sub SetText(idx As Integer, name As String, value As String, Optional isExpression As Boolean = False, Optional isNull As Boolean = False, Optional op As String = "")
        Put(idx, New Param With {.Name = name, .Value = value, .IsExpression = isExpression, .IsNull = isNull, .Op = op})
    End Sub

    Public Sub SetDate(idx As Integer, name As String, value As Date, Optional isNull As Boolean = False, Optional op As String = "")
        Put(idx, New Param With {.Name = name, .Value = value.ToString("yyyy-MM-dd HH:mm:ss"), .IsNull = isNull, .Op = op})
    End Sub

    Public Sub Clear()
        m_rows.Clear()
    End Sub

    Private Sub Put(idx As Integer, p As Param)
        If m_rows.Count = 0 OrElse m_rows(m_rows.Count - 1).ContainsKey(idx) Then m_rows.Add(New SortedDictionary(Of Integer, Param))
        m_rows(m_rows.Count - 1)(idx) = p
    End Sub

    Friend ReadOnly Property RowCount As Integer
        Get
            Return m_rows.Count
        End Get
    End Property

    Friend Function Row(i As Integer) As List(Of Param)
        Return If(i < m_rows.Count, New List(Of Param)(m_rows(i).Values), New List(Of Param))
    End Function
End Class

Public Class cESParamsClass
    Inherits cESParams
End Class
