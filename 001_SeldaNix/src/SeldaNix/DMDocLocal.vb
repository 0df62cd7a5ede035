' Reads and writes document check-in records through the BusinessObject database helpers. The
' constructor opens the local iDoc.mdb beside the executable and runs a one-time table setup.
' After that, SaveRecord replaces a WF_OR_PBD row inside a transaction, LoadRecord reads one WF_DM
' check-in row, and FindIdByName resolves a path to its nDMFatherId in WF_DM_PATH. Each Friend
' method resets m_err first and signals failure by returning False with the error left in m_err.
' COM exceptions are recorded as they are, and any other exception is recorded as code 20001.
Namespace SeldaNix
Public Class DmDocLocal
    Inherits BusinessObject

    ''' <summary>
    ''' Opens iDoc.mdb in the application's startup folder and then sets up the local table; the
    ''' Boolean from CheckSomeValueExists is ignored, so a failed setup does not stop construction
    ''' and is visible only through m_err.
    ''' </summary>
    Sub New()
        Me.ConnectLocal("iDoc.mdb", System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "iDoc.mdb"))
        CheckSomeValueExists()
    End Sub
    '修改记录
    Friend Function SaveRecord(ByVal nPBDid As Integer, ByVal nCreateFolderId As Integer, ByVal nExtractVersion As Integer, ByVal szDocName As String, ByVal szDocPath As String, ByVal szCheckInMes As String) As Boolean
        ' Set once BeginTrans succeeds and cleared only after CommitTrans; while it is True the
        ' Finally block rolls back, which covers every early Return False and every caught
        ' exception.
        Dim bOpenTran As Boolean = False
        Try
            Me.m_err.Reset()

            m_oDba = NewDBAForRPC()

            If m_oDba.BeginTrans = False Then
                Me.m_err.CheckExecIsOk(m_oDba)
                Return False
            End If
            bOpenTran = True
            Dim oCon As New CoDBCommonLib.cESParams
            oCon.SetInt(0, "nPBDid", nPBDid)
            oCon.SetInt(1, "nExtractVersion", nExtractVersion)
            If m_oDba.DeleteTable("WF_OR_PBD", oCon) = False Then
                Me.m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            ' Slots are numbered from 0 by incrementing before each use, so the seven columns take
            ' indexes 0 to 6 in the order written.
            Dim nIndex As Integer = -1
            Dim oPar As New CoDBCommonLib.cESParams


            nIndex += 1
            oPar.SetInt(nIndex, "nPBDid", nPBDid)

            nIndex += 1
            oPar.SetInt(nIndex, "nCreateFolderId", nCreateFolderId)

            nIndex += 1
            oPar.SetInt(nIndex, "nExtractVersion", nExtractVersion)

            nIndex += 1
            oPar.SetText(nIndex, "szDocName", szDocName)

            nIndex += 1
            ' The check-in time comes from DBPub.SqlFuncDateTime for the connection's DBMSType,
            ' not from a caller argument.
            oPar.SetText(nIndex, "szCheckInTime", DBPub.SqlFuncDateTime(m_oDba.DBMSType), True)

            nIndex += 1
            oPar.SetText(nIndex, "szDocPath", szDocPath)

            nIndex += 1
            oPar.SetText(nIndex, "szCheckInMes", szCheckInMes)

            If m_oDba.InsertTable("WF_OR_PBD", oPar) = False Then
                Me.m_err.CheckExecIsOk(m_oDba)
                Return False
            End If


            If m_oDba.CommitTrans = False Then
                Me.m_err.CheckExecIsOk(m_oDba)
                Return False
            End If
            bOpenTran = False
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            Me.m_err.SetError(ex)
        Catch ex As System.Exception
            Me.m_err.SetError(20001, ex.Message)
        Finally
            If bOpenTran = True Then
                m_oDba.RollbackTrans()
                bOpenTran = False
            End If
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Reads one WF_DM row for a document and version and returns its path, check-in time, message
    ''' and owner through the ByRef arguments.
    ''' </summary>
    Friend Function LoadRecord(ByVal nDMId As Integer, ByVal nUserId As Integer, ByVal nDMVersion As Integer, ByRef szPath As String, ByRef szCheckInTime As String, ByRef szCheckinMes As String, ByRef nOwnerId As Integer) As Boolean
        Try
            Me.m_err.Reset()

            m_oDba = NewDBAForRPC()

            ' Only these two outputs are reset; szCheckInTime and nOwnerId keep whatever the
            ' caller passed in unless a row is found.
            szPath = ""
            szCheckinMes = ""

            Dim oPar As New CoDBCommonLib.cESParams
            oPar.SetInt(0, "nDMId", nDMId)
            ' Slot 1 is filled only for a positive nUserId, so zero or a negative id drops the
            ' employee filter, while nDMVersion keeps slot 2 either way.
            If nUserId > 0 Then
                oPar.SetInt(1, "nEmployeeId", nUserId)
            End If
            oPar.SetInt(2, "nDMVersion", nDMVersion)
            Dim oData As CoDBCommonLib.IESRecordset = m_oDba.SelectTable("WF_DM", Join(New String() {"nDMId", "szPath", "szCheckInTime", "szCheckInName", "szCheckInMes", "nEmployeeId"}, ","), oPar, "")
            If Me.m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            ' No matching row still returns True, so success does not mean a record was found.
            If oData.eof Then
                Return True
            End If

            ' Indexes follow the column list above: 1 szPath, 2 szCheckInTime, 4 szCheckInMes, 5
            ' nEmployeeId; szCheckInName at 3 is selected but not returned.
            szPath = oData.fieldsText(1)
            szCheckInTime = oData.fieldsText(2)
            szCheckinMes = oData.fieldsText(4)
            nOwnerId = oData.fieldsInt(5)
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            Me.m_err.SetError(ex)
        Catch ex As System.Exception
            Me.m_err.SetError(20001, ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Looks up nDMFatherId in WF_DM_PATH by exact match on szPathName, using the path with a
    ''' directory separator appended in the first two branches; no row returns False with m_err
    ''' untouched.
    ''' </summary>
    Friend Function FindIdByName(ByVal szPathName As String, ByRef nFatherId As Integer) As Boolean
        Try
            Me.m_err.Reset()

            Dim oCon As New CoDBCommonLib.cESParams
            ' A Nothing name or one shorter than four characters makes this throw, and the general
            ' Catch records error 20001 and returns False.
            If szPathName.Contains(szPathName.Substring(szPathName.Length - 4, 4)) = True Then
                oCon.SetText(0, "szPathName", szPathName + System.IO.Path.DirectorySeparatorChar, , "=")
            ElseIf _
                IsNumeric(szPathName.Substring(szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)) = True And _
                (szPathName.Substring(0, szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)).EndsWith("一") Or _
                 szPathName.Substring(0, szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)).EndsWith("二") Or _
                 szPathName.Substring(0, szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)).EndsWith("三") Or _
                 szPathName.Substring(0, szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)).EndsWith("四") Or _
                 szPathName.Substring(0, szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)).EndsWith("五") Or _
                 szPathName.Substring(0, szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)).EndsWith("六")) Then
                oCon.SetText(0, "szPathName", szPathName.Substring(0, szPathName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)) + System.IO.Path.DirectorySeparatorChar, , "=")
            Else
                oCon.SetText(0, "szPathName", szPathName, , "=")
            End If

            Dim rsData As CoDBCommonLib.IESRecordset = DBAccessor.SelectTable("WF_DM_PATH", "nDMFatherId", oCon, "")

            If Me.m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            If rsData.eof Then
                Return False
            Else
                ' Only the first row is used when several paths match.
                nFatherId = rsData.fieldsInt(0)
                Return True
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            Me.m_err.SetError(ex)
        Catch ex As System.Exception
            Me.m_err.SetError(20001, ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' A Static local in an instance method lives per object, so the guard skips repeated calls on
    ''' the same instance, and each new DmDocLocal runs CreateLocalTable again.
    ''' </summary>
    Private Function CheckSomeValueExists() As Boolean
        Static bChecked As Boolean = False
        If bChecked Then
            Return True
        End If
        ' bChecked stays False on failure, so a later call on the same object retries the setup.
        If CreateLocalTable() = False Then
            Return False
        End If
        bChecked = True
        Return True
    End Function
    ''' <summary>
    ''' Builds one statement from nine column types, three integer followed by six string, and runs
    ''' it through m_oDba.ExecSql with an empty parameter set; on failure the error is copied into
    ''' m_err.
    ''' </summary>
    Private Function CreateLocalTable() As Boolean
        Dim oPar As CoDBCommonLib.cESParams
        Dim szSql As String = ""
        szSql = ""
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_Integer)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_Integer)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_Integer)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_String)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_String)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_String)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_String)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_String)
        szSql = szSql & "" & GetFieldType(ESCommon.CESEnum_DataType.ES_DataType_String)
        szSql &= ""
        szSql &= ""
        oPar = New CoDBCommonLib.cESParams
        If m_oDba.ExecSql(szSql, oPar, "", False, 1) = False Then
            Me.m_err.CheckExecIsOk(m_oDba)
            Return False
        End If
        Return True
    End Function
    Private Function GetFieldType(ByVal eDataType As ESCommon.CESEnum_DataType) As String
        Dim szType As String = ""
        If eDataType = ESCommon.CESEnum_DataType.ES_DataType_Integer OrElse eDataType = ESCommon.CESEnum_DataType.ES_DataType_Long Then
            szType = ""
        Else
            szType = ""
        End If
        Return szType
    End Function

End Class
End Namespace
