' Stand-in for ESCommon's IRecordset and RS_Local: a read-only cursor over the rows of a query.
' A new IRecordset holds no rows.
Public Class IRecordset
    Protected m_names As String() = {}
    Protected m_types As Type() = {}
    Protected m_data As Object(,) = New Object(-1, -1) {}
    Private m_pos As Integer

    Public ReadOnly Property EOF() As Boolean
        Get
            Return m_pos >= RowCount
        End Get
    End Property

    Public ReadOnly Property BOF() As Boolean
        Get
            Return RowCount = 0
        End Get
    End Property

    ' Field of the current row by 0-based position or by name; a NULL gives DefaultValue when
    ' one is passed.
    Public Function Fields(ByVal Index As Object, Optional ByVal DefaultValue As Object = Nothing) As Object
        Dim v = RowFields(m_pos, If(TypeOf Index Is String, Array.FindIndex(m_names, Function(n) String.Equals(n, CStr(Index), StringComparison.OrdinalIgnoreCase)), CInt(Index)))
        Return If(IsDBNull(v) AndAlso DefaultValue IsNot Nothing, DefaultValue, v)
    End Function

    Public Function RowFields(ByVal Row As Integer, ByVal Field As Integer) As Object
        Return m_data(Field, Row)
    End Function

    Public Function FieldName(ByVal Index As Integer) As String
        Return m_names(Index)
    End Function

    ' 4 for a date, 3 for a floating-point number, 1 for an integer, 2 otherwise.
    Public Function FieldType(ByVal Index As Integer) As Integer
        Select Case Type.GetTypeCode(m_types(Index))
            Case TypeCode.DateTime : Return CESEnum_FieldType.fdt_date
            Case TypeCode.Double, TypeCode.Single, TypeCode.Decimal : Return CESEnum_FieldType.fdt_double
            Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Byte, TypeCode.Boolean : Return 1
        End Select
        Return 2
    End Function

    Public ReadOnly Property FieldCount() As Integer
        Get
            Return m_names.Length
        End Get
    End Property

    Public ReadOnly Property RowCount() As Integer
        Get
            Return m_data.GetLength(1)
        End Get
    End Property

    Public ReadOnly Property TotalCount() As Integer
        Get
            Return RowCount
        End Get
    End Property

    Public Sub moveNext()
        m_pos += 1
    End Sub
End Class

' The rows of a zenvoRia recordset.
Public Class RS_Local
    Inherits IRecordset
    Private ReadOnly m_rs As zenvoRia.cRecordset

    Public Sub New(ByVal rs As zenvoRia.cRecordset)
        m_rs = rs
        m_names = rs.FieldNames
        m_types = rs.FieldTypes
        m_data = rs.GetRows(-1, 0, Nothing, False)
    End Sub

    ' The zenvoRia recordset underneath.
    Public Function Instance() As zenvoRia.cRecordset
        Return m_rs
    End Function
End Class
