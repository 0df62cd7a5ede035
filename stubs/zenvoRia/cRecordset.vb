' Stand-in for the zenvoRia engine's cRecordset: the rows of a query, read in full when it opens.
Imports Mono.Data.Sqlite

Public Class cRecordset
    Private ReadOnly m_names As String()
    Private ReadOnly m_types As Type()
    Private ReadOnly m_rows As New List(Of Object())

    Friend Sub New(ByVal rd As SqliteDataReader)
        Dim n = rd.FieldCount
        ReDim m_names(n - 1), m_types(n - 1)
        For i = 0 To n - 1
            m_names(i) = rd.GetName(i)
            m_types(i) = rd.GetFieldType(i)
        Next
        While rd.Read()
            Dim row(n - 1) As Object
            rd.GetValues(row)
            m_rows.Add(row)
        End While
    End Sub

    Public ReadOnly Property RecordCount() As Integer
        Get
            Return m_rows.Count
        End Get
    End Property

    ' Field names and their .NET types, in query order.
    Public ReadOnly Property FieldNames() As String()
        Get
            Return m_names
        End Get
    End Property

    Public ReadOnly Property FieldTypes() As Type()
        Get
            Return m_types
        End Get
    End Property

    ' The rows as an array indexed (field, record), both from 0; TransPosed gives (record, field).
    Public Function GetRows(Optional ByVal RowCount As Integer = -1, Optional ByVal StartIdxZeroBased As Integer = 0, Optional ByVal FieldListCommaSeparated As String = Nothing, Optional ByVal TransPosed As Boolean = False) As Object(,)
        If Not String.IsNullOrEmpty(FieldListCommaSeparated) Then Throw New NotSupportedException("GetRows with a field list")
        Dim n = m_rows.Count - StartIdxZeroBased
        If RowCount >= 0 AndAlso RowCount < n Then n = RowCount
        Dim a(If(TransPosed, n, m_names.Length) - 1, If(TransPosed, m_names.Length, n) - 1) As Object
        For r = 0 To n - 1
            For f = 0 To m_names.Length - 1
                If TransPosed Then a(r, f) = m_rows(StartIdxZeroBased + r)(f) Else a(f, r) = m_rows(StartIdxZeroBased + r)(f)
            Next
        Next
        Return a
    End Function
End Class
