' Fills a typed collection with one DmBaseLine per record selected by a repository id, using the
' data access object and error holder inherited from BaseDocumentCollection. The constructors only
' forward fixed flags and the connection state to the base.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports CoDbCommonLib

Namespace SeldaNix
Public Class DmBaseLines
    Inherits BaseDocumentCollection(Of DmBaseLine)

    Public Sub New()
        MyBase.New(True, False)
    End Sub

    Public Sub New(ByVal connstate As ESCommon.CESType_ConnState)
        ' An empty otherDb is passed when the caller names none.
        Me.New(connstate, "")
    End Sub

    Public Sub New(ByVal connState As ESCommon.CESType_ConnState, ByVal otherDb As String)
        MyBase.New(connState, otherDb, True, False)
    End Sub
    Public Function GetAll(ByVal repositoryId As Integer) As Boolean
        m_err.Reset()
        Try
            ' Clearing first means a failed query leaves the collection empty, not stale.
            Me.Clear()
            Dim params As cESParams = New cESParams()
            params.SetInt(0, ESDprop.AttrId, repositoryId, False, "")
            Dim rs As IESRecordset = m_oDba.SelectTable(ESDtable.TABLENAME, ESDtable.PROP, params, "", "", "")
            If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then Return False
            ' No matching rows still counts as success.
            If rs.Eof = True Then
                Return True
            End If
            Dim item As DmBaseLine = Nothing
            While (Not rs.Eof)
                item = New DmBaseLine(m_oConnState)
                item.SetPropFromRs(rs)
                Me.Add(item)
                rs.MoveNext()
            End While
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            ' Other exceptions are recorded under code 20508, and both catch paths end by
            ' returning False.
            m_err.SetError(20508, ex.Message, "")
        End Try
        Return False
    End Function

End Class
End Namespace
