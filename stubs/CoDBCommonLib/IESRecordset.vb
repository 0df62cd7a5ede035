' Stand-in for CoDBCommonLib's IESRecordset: a forward-only recordset, read in full from SQLite.
Imports Mono.Data.Sqlite

Public Class IESRecordset
    Private ReadOnly m_names As New List(Of String)
    Private ReadOnly m_rows As New List(Of Object())
    Private m_pos As Integer

    Friend Sub New(rd As SqliteDataReader)
        For i As Integer = 0 To rd.FieldCount - 1
            m_names.Add(rd.GetName(i))
        Next
        While rd.Read()
            Dim row(rd.FieldCount - 1) As Object
            rd.GetValues(row)
            m_rows.Add(row)
        End While
    End Sub

    Public ReadOnly Property eof As Boolean
        Get
            Return m_pos >= m_rows.Count
        End Get
    End Property

    Public ReadOnly Property rowCount As Integer
        Get
            Return m_rows.Count
        End Get
    End Property

    Public Sub MoveNext()
        m_pos += 1
    End Sub

    Public Function fieldsInt(key As Object, Optional def As Integer = 0) As Integer
        Dim v As Object = Field(key)
        Return If(v Is Nothing, def, Convert.ToInt32(v))
    End Function

    Public Function fieldsText(key As Object, Optional def As String = "") As String
        Dim v As Object = Field(key)
        Return If(v Is Nothing, def, Convert.ToString(v))
    End Function

    Public Function fieldsDate(key As Object, Optional def As Date = #1/1/1900#) As Date
        Dim v As Object = Field(key)
        Return If(v Is Nothing, def, Convert.ToDateTime(v))
    End Function

    ' A name is matched whole, then without its "table." prefix; NULL reads as Nothing.
    Private Function Field(key As Object) As Object
        Dim i As Integer
        If TypeOf key Is String Then
            Dim name As String = CStr(key)
            i = m_names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then
                name = name.Substring(name.LastIndexOf("."c) + 1)
                i = m_names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            End If
            If i < 0 Then Throw New IndexOutOfRangeException(CStr(key))
        Else
            i = CInt(key)
        End If
        Dim v As Object = m_rows(m_pos)(i)
        Return If(TypeOf v Is DBNull, Nothing, v)
    End Function
End Class
