' Returns a paged, sorted recordset of log rows for a repository, folder or document. Its one
' query method builds its SQL from database resource labels and binds the object id as a
' parameter. It then adds an ordering clause and hands the query to the shared pager, which runs
' it through the inherited m_oDba. Failures are recorded in the inherited m_err and reported to
' callers as Nothing.
Option Explicit On

#Region "Imports"
Imports System.Windows.Forms
#End Region 'Imports

Namespace SeldaNix
Public Class DmLogs : Inherits BusinessObject

    Public Sub New(ByVal connState As ESCommon.CESType_ConnState, Optional ByVal otherDb As String = "")
        MyBase.New(connState, otherDb)
    End Sub
    
    'Return Doc Log
    Public Function GetAll(ByVal objectId As Integer, ByVal objectType As CESENUM_DMLOG_OBJTYPE, _
                            Optional ByVal pageSize As Integer = 0, Optional ByVal pageIndex As Integer = 1, _
                            Optional ByRef orderBy As String = "", Optional ByVal sortMode As SortOrder = SortOrder.None, _
                            Optional ByRef rowCount As Integer = 0) As CoDBCommonLib.IESRecordset

        ' Clears any earlier error so that m_err after this call reflects only this query.
        m_err.Reset()
        Try

            'Setup Query
            Dim sql As String = GetDbResourceLabel(19952) & Join(New String() {GetDbResourceLabel(19970), GetDbResourceLabel(19992), _
                                                      GetDbResourceLabel(20018), GetDbResourceLabel(20040), _
                                                      GetDbResourceLabel(20058), GetDbResourceLabel(20078), _
                                                      GetDbResourceLabel(20096), GetDbResourceLabel(20124), _
                                                      GetDbResourceLabel(20142)}, GetDbResourceLabel(20164)) & GetDbResourceLabel(20170)
            Dim params As CoDBCommonLib.cESParams = New CoDBCommonLib.cESParams()
            ' An objectType outside these three cases adds no filter and binds no parameter, so
            ' the base query runs unfiltered.
            Select Case objectType
                Case CESENUM_DMLOG_OBJTYPE.kObjIsRepository
                    params.SetInt(0, GetDbResourceLabel(20294), objectId, False, "")
                    sql += GetDbResourceLabel(20324)
                Case CESENUM_DMLOG_OBJTYPE.kObjIsFolder
                    params.SetInt(0, GetDbResourceLabel(20376), objectId, False, "")
                    sql += GetDbResourceLabel(20398)
                Case CESENUM_DMLOG_OBJTYPE.kObjIsDoc
                    params.SetInt(0, GetDbResourceLabel(20594), objectId, False, "")
                    ' Only the document case binds a second parameter, at index 1, carrying the
                    ' object type next to the id.
                    params.SetInt(1, GetDbResourceLabel(20616), objectType, False, "")
                    sql += GetDbResourceLabel(20642)
            End Select

            'Build orders
            Dim strOrder As String = ""
            If orderBy.Length > 0 Then
                strOrder = QueryHelpers.QueryPager.AppendSortOrder(orderBy, sortMode)
            Else
                ' With an empty orderBy, a fixed default ordering is used and sortMode is ignored.
                strOrder = GetDbResourceLabel(20730)
            End If
            ' The ordering clause must be appended after the filter text chosen above, because it
            ' ends the statement.
            sql = sql & GetDbResourceLabel(20758) & strOrder 'ending of ASC(ORDER BY ......)

            'Do Queries
            Dim rs As CoDBCommonLib.IESRecordset = QueryHelpers.QueryPager.GetPagedRecordset(sql, params, pageSize, pageIndex, rowCount, m_oDba)
            ' The pager may return a recordset even when the database call failed, so the access
            ' layer's status decides whether rs is returned.
            If Not Me.m_err.CheckExecIsOk(m_oDba, Me.ToString) Then
                Return Nothing
            End If
            Return rs
        Catch comEx As System.Runtime.InteropServices.COMException
            ' Errors are stored in m_err instead of thrown, so callers that receive Nothing must
            ' read m_err for the cause.
            Me.m_err.SetError(comEx)
            Return Nothing
        Catch ex As System.Exception
            Me.m_err.SetError(20508, ex.Message, "")
            Return Nothing
        End Try
    End Function

End Class
End Namespace
