' Manages one baseline of a document repository: a row in the baseline table plus snapshot copies
' of the repository's current document versions and files. Properties hold one baseline's values,
' which GetOne and SetPropFromRs fill from the database; CreateBaseLine writes them under a newly
' drawn id and copies the repository's version rows into the baseline tables. Delete clears the
' snapshot tables before the baseline row, and both create and delete write an operation log
' through AddOneLog, which reads the name and repository id held in the fields. GetAllDocs lists a
' snapshot's documents, and DownLoad uses it to fetch each one into a local folder. Failures are
' recorded in m_err and reported by a False or Nothing return rather than thrown.
Imports ESCommon
Imports CoDBCommonLib


Namespace SeldaNix
''' <summary>
''' Holds one baseline's row; key exposes the baseline id to IBaseLineSource callers, and it stays 0
''' until GetOne, SetPropFromRs or a successful CreateBaseLine sets it.
''' </summary>
Public Class DmBaseLine
    Inherits Bo
    Implements Interop.IBaseLineSource


    Public Sub New(ByVal connState As CESType_ConnState)
        Me.New(connState, "")
    End Sub

    Public Sub New(ByVal connState As CESType_ConnState, ByVal otherDb As String)
        MyBase.New(connState, otherDb)
    End Sub

    '基线id
    Private m_baseLineId As Integer = 0
    '文档库id
    Private m_repositoryId As Integer = 0
    '基线名称
    Private m_baseLineName As String = ""
    '创建时间
    Private m_createTime As DateTime = #1/1/1900#
    '描述
    Private m_description As String = ""

    ''' <summary>
    ''' Overwrites all five fields at once, so any argument left out resets its field to the default
    ''' shown rather than keeping the old value.
    ''' </summary>
    Public Sub Init(Optional ByVal baseLineId As Integer = 0, _
            Optional ByVal repositoryId As Integer = 0, _
            Optional ByVal baseLineName As String = "", _
            Optional ByVal createTime As DateTime = #1/1/1900#, _
            Optional ByVal description As String = "")

        Me.m_baseLineId = baseLineId
        Me.m_repositoryId = repositoryId
        Me.m_baseLineName = baseLineName
        Me.m_createTime = createTime
        Me.m_description = description
        
    End Sub


    Public ReadOnly Property key() As Object Implements Interop.IBaseLineSource.key
        Get
            Return m_baseLineId
        End Get
    End Property


    '基线id
    Public ReadOnly Property baseLineId() As Integer
        Get
            Return m_baseLineId
        End Get
    End Property

    '文档库id
    Public Property repositoryId() As Integer
        Get
            Return m_repositoryId
        End Get
        Set(ByVal Value As Integer)
            m_repositoryId = Value
        End Set
    End Property

    '基线名称
    Public Property baseLineName() As String
        Get
            Return m_baseLineName
        End Get
        Set(ByVal Value As String)
            m_baseLineName = Value
        End Set
    End Property

    '创建时间
    Public ReadOnly Property createTime() As DateTime
        Get
            Return m_createTime
        End Get
    End Property

    '描述
    Public Property description() As String
        Get
            Return m_description
        End Get
        Set(ByVal Value As String)
            m_description = Value
        End Set
    End Property

    ''' <summary>
    ''' Selects the full baseline row for the given id and, on success, replaces every field through
    ''' SetPropFromRs; on a missing row or a database failure the fields keep their previous values
    ''' and m_err holds the reason.
    ''' </summary>
    Public Function GetOne(ByVal baseLineId As Integer) As Boolean
        Try
            m_err.Reset()
            Dim rs As IESRecordset
            Dim params As cESParams
            params = New cESParams
            params.SetInt(0, FldName.kBaseLineId, baseLineId)

            rs = m_oDba.SelectTable(TblName.kDmBaseLine, _
                FldName.kAll, params)
            If m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            ' Only the first row is read; eof right after the select means no baseline has this
            ' id, reported as error 20501 with the id in the message.
            If rs.eof = True Then
                m_err.SetError(20501, _
                    m_err.GetErrMsg(ResourceExternal.GetText(ERR_DM_BASELINENOTEXIST), baseLineId))
                Return False
            End If
            Call SetPropFromRs(rs)
            Return True
        Catch comErr As System.Runtime.InteropServices.COMException
            Call m_err.SetError(comErr)
        Catch Exp As Exception
            Call m_err.SetError(20500, Exp.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Reads the recordset's current row without advancing it, so the caller must make sure rs is
    ''' not at eof.
    ''' </summary>
    Public Sub SetPropFromRs(ByVal rs As IESRecordset)
        Init(rs.fieldsInt(FldName.kBaseLineId), _
                rs.fieldsInt(FldName.kRepositoryId), _
                rs.fieldsText(FldName.kBaseLineName), _
                rs.fieldsDate(FldName.kCreateTime), _
                rs.fieldsText(FldName.kDescription))
    End Sub


    ''' <summary>
    ''' Takes repositoryId, baseLineName and description from the fields; any existing m_baseLineId
    ''' is ignored and replaced by a new id only once everything has been committed.
    ''' </summary>
    Public Function CreateBaseLine() As Boolean
        m_err.Reset()
        Try
            Dim baseLineId As Integer
            baseLineId = DBPub.GetSysId(m_oDba, CESENUM_SYSID.kSysIdDmBaseLineId, 1)

            ' The index starts at -1 and is incremented before each Set, so the five values occupy
            ' parameter slots 0 to 4 in order.
            Dim k As Integer
            k = -1

            Dim params As cESParams
            params = New cESParams()

            With params
                k += 1
                .SetInt(k, FldName.kBaseLineId, baseLineId)
                k += 1
                .SetInt(k, FldName.kRepositoryId, m_repositoryId)
                k += 1
                .SetText(k, FldName.kBaseLineName, m_baseLineName)
                k += 1
                ' The create time does not come from m_createTime; the text of the DBMS's
                ' current-time function for this connection's DBMSType is written instead, so the
                ' stored time is taken by the database.
                .SetText(k, FldName.kCreateTime, DBPub.SqlFuncDateTime(m_oDba.DBMSType), True, False)
                k += 1
                .SetText(k, FldName.kDescription, m_description)

            End With

            If m_oDba.InsertTable(TblName.kDmBaseLine, params) = False Then
                m_err.CheckExecIsOk(m_oDba, ToString())
                Return False
            End If


            Dim sql As String

            Dim params1 As cESParams
            ' These two parameters, baseline id and repository id, are shared by all four copy
            ' statements and bind to their kFldParam-prefixed placeholders.
            params1 = New cESParams()
            ''''---------------------------------------------------------------------
            k = -1
            k += 1
            params1.SetInt(k, FldName.kBaseLineId, baseLineId)
            k += 1
            params1.SetInt(k, FldName.kRepositoryId, m_repositoryId)


            ' Copies every DmDocVer row of the repository into the baseline's document table, with
            ' the new baseline id supplied as a bound value in the select list; for example,
            ' repository 7 with 3 version rows yields 3 rows tagged with the new baseline id.
            sql = "insert into " & TblName.kDmBaseLineDoc & "(" & _
                Join(New String() {FldName.kBaseLineId, _
                            FldName.kRepositoryId, _
                            FldName.kDocId, _
                            FldName.kVersionId, _
                            FldName.kVersionFullId, _
                            FldName.kDocName, _
                            FldName.kDocOuterId}, ", ") & _
                ") select " & _
                Join(New String() {CESDefine.kFldParam & FldName.kBaseLineId, _
                            "a." & FldName.kRepositoryId, _
                            "a." & FldName.kDocId, _
                            "a." & FldName.kVersionId, _
                            "a." & FldName.kVersionFullId, _
                            "a." & FldName.kDocName, _
                            "a." & FldName.kDocOuterId}, ", ") & _
                " from " & TblName.kDmDocVer & " a" & _
                " where a." & FldName.kRepositoryId & "=" & CESDefine.kFldParam & FldName.kRepositoryId

            If m_oDba.ExecSql(sql, params1) = False Then
                m_err.CheckExecIsOk(m_oDba, ToString())
                Return False
            End If

            ' Reads from the rows just inserted into the baseline document table rather than from
            ' DmDocVer, so it must run after the previous insert; filtering on both ids keeps it
            ' to this snapshot.
            sql = "insert into " & TblName.kDmBaseLineDocVer & "(" & _
                Join(New String() {FldName.kBaseLineId, _
                            FldName.kDocId, _
                            FldName.kVersionId}, ", ") & _
                ") select " & _
                Join(New String() {"a." & FldName.kBaseLineId, _
                            "a." & FldName.kDocId, _
                            "a." & FldName.kVersionId}, ", ") & _
                " from " & TblName.kDmBaseLineDoc & " a" & _
                " where a." & FldName.kBaseLineId & "=" & CESDefine.kFldParam & FldName.kBaseLineId & _
                " and a." & FldName.kRepositoryId & "=" & CESDefine.kFldParam & FldName.kRepositoryId

            If m_oDba.ExecSql(sql, params1) = False Then
                m_err.CheckExecIsOk(m_oDba, ToString())
                Return False
            End If

            ' Records the file id for each document version of the repository under the new
            ' baseline, again selected straight from DmDocVer.
            sql = "insert into " & TblName.kDmBaseLineDocVerFile & "(" & _
                Join(New String() {FldName.kBaseLineId, _
                            FldName.kDocId, _
                            FldName.kVersionId, _
                            FldName.kFileId}, ", ") & _
                ") select " & _
                Join(New String() {CESDefine.kFldParam & FldName.kBaseLineId, _
                            "a." & FldName.kDocId, _
                            "a." & FldName.kVersionId, _
                            "a." & FldName.kFileId}, ", ") & _
                " from " & TblName.kDmDocVer & " a" & _
                " where a." & FldName.kRepositoryId & "=" & CESDefine.kFldParam & FldName.kRepositoryId

            If m_oDba.ExecSql(sql, params1) = False Then
                m_err.CheckExecIsOk(m_oDba, ToString())
                Return False
            End If

            ' Stores each file id and file name of the repository's versions under the new
            ' baseline and repository.
            sql = "insert into " & TblName.kDmBaseDataFile & "(" & _
                Join(New String() {FldName.kBaseLineId, _
                            FldName.kRepositoryId, _
                            FldName.kFileId, _
                            FldName.kFileName}, ", ") & _
                ") select " & _
                Join(New String() {CESDefine.kFldParam & FldName.kBaseLineId, _
                            "a." & FldName.kRepositoryId, _
                            "a." & FldName.kFileId, _
                            "a." & FldName.kFileName}, ", ") & _
                " from " & TblName.kDmDocVer & " a" & _
                " where a." & FldName.kRepositoryId & "=" & CESDefine.kFldParam & FldName.kRepositoryId

            If m_oDba.ExecSql(sql, params1) = False Then
                m_err.CheckExecIsOk(m_oDba, ToString())
                Return False
            End If

            ' The commit is reached only after the baseline row and all four copies have
            ' succeeded; any earlier failure returns False before it.
            If m_oDba.CommitTrans() = False Then
                m_err.CheckExecIsOk(m_oDba, ToString())
                Return False
            End If

            ' The field takes the new id only after the commit, so a failed create leaves
            ' m_baseLineId unchanged; m_createTime is not updated here.
            m_baseLineId = baseLineId
            ' The log is written after the commit and its outcome does not affect the True
            ' returned.
            Call AddOneLog(baseLineId, CESENUM_DMLOG_OPTYPE.kDmLogOpAdd)

            Return True
        Catch comErr As _
            System.Runtime.InteropServices.COMException
            Call m_err.SetError(comErr)
        Catch Exp As Exception
            Call m_err.SetError(20505, Exp.Message)
        End Try
        Return False

    End Function


    Public Function GetAllDocs() As DmDocs
        Return GetAllDocs(m_baseLineId)
    End Function

    ''' <summary>
    ''' Reads version id, document id and full version id of every document in the baseline and
    ''' builds one DmDoc per row through DmDoc.SetPropFromRs; m_err is not reset here, so callers
    ''' should reset it first if they test it afterwards.
    ''' </summary>
    Public Function GetAllDocs(ByVal baseLineId As Integer) As DmDocs
        Try
            Dim docs As New DmDocs(m_oConnState)
            Dim doc As DmDoc
            Dim rs As IESRecordset
            Dim params As cESParams
            params = New cESParams
            params.SetInt(0, FldName.kBaseLineId, baseLineId)

            Dim strSql As String = ""
            strSql = "select a." & FldName.kVersionId & ", " & _
                        "a." & FldName.kDocId & ", " & _
                        "a." & FldName.kVersionFullId & _
                        " from " & TblName.kDmBaseLineDoc & " a" & _
                        " where a." & FldName.kBaseLineId & "=" & CESDefine.kFldParam & FldName.kBaseLineId


            rs = m_oDba.ExecQuery(strSql, params)
            If m_err.CheckExecIsOk(m_oDba, ToString()) = False Then
                Return Nothing
            End If

            ' A baseline with no documents returns Nothing rather than an empty collection, the
            ' same value a failed query returns, so m_err is what tells the two apart.
            If rs.eof = True Then
                Return Nothing
            End If

            doc = Nothing

            Do While rs.eof = False
                doc = New DmDoc(m_oConnState)
                doc.SetPropFromRs(rs)
                docs.Add(doc)
                rs.MoveNext()
            Loop
            Return docs
        Catch comErr As _
            System.Runtime.InteropServices.COMException
            Call m_err.SetError(comErr)
        Catch Exp As Exception
            Call m_err.SetError(20506, Exp.Message)
        End Try
        Return Nothing
    End Function


    Public Function Delete() As Boolean
        Return Delete(m_baseLineId)
    End Function

    ''' <summary>
    ''' Deletes the baseline with the given id, which need not be the one loaded; name and
    ''' repository id are saved first so the Finally block can put them back.
    ''' </summary>
    Public Function Delete(ByVal baseLineId As Integer) As Boolean
        m_err.Reset()
        Dim savedName As String = m_baseLineName
        Dim savedRepositoryId As Integer = m_repositoryId
        Try
            Dim params As cESParams
            params = New cESParams
            params.SetInt(0, FldName.kBaseLineId, baseLineId)
            ' For the loaded baseline the fields already hold its name and repository id; for any
            ' other id they are fetched here so AddOneLog can describe the deleted baseline.
            If baseLineId <> m_baseLineId Then
                Dim rs As IESRecordset

                rs = m_oDba.SelectTable(TblName.kDmBaseLine, _
                    FldName.kAll, params)
                If m_err.CheckExecIsOk(m_oDba) = False Then
                    Return False
                End If
                If rs.eof = True Then
                    m_err.SetError(20501, _
                        m_err.GetErrMsg(ResourceExternal.GetText(ERR_DM_BASELINENOTEXIST), baseLineId))
                    Return False
                End If
                m_baseLineName = rs.fieldsText(FldName.kBaseLineName)
                m_repositoryId = rs.fieldsInt(FldName.kRepositoryId)
            End If


            ' Snapshot tables are cleared first and the baseline row last; each step stops at the
            ' first failure and returns before the commit.
            m_oDba.DeleteTable(TblName.kDmBaseLineDocVerFile, params)
            If m_err.CheckExecIsOk(m_oDba) = False Then Return False
            m_oDba.DeleteTable(TblName.kDmBaseLineDocVer, params)
            If m_err.CheckExecIsOk(m_oDba) = False Then Return False
            m_oDba.DeleteTable(TblName.kDmBaseLineDoc, params)
            If m_err.CheckExecIsOk(m_oDba) = False Then Return False
            m_oDba.DeleteTable(TblName.kDmBaseDataFile, params)
            If m_err.CheckExecIsOk(m_oDba) = False Then Return False
            m_oDba.DeleteTable(TblName.kDmBaseLine, params)
            If m_err.CheckExecIsOk(m_oDba) = False Then Return False

            If m_oDba.CommitTrans() = False Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            ' This still runs inside the Try, so it sees the name and repository id loaded for the
            ' deleted id; the restore in Finally happens afterwards.
            Call AddOneLog(baseLineId, CESENUM_DMLOG_OPTYPE.kDmLogOpDelete)
            Return True
        Catch comErr As _
            System.Runtime.InteropServices.COMException
            Call m_err.SetError(comErr)
        Catch Exp As Exception
            Call m_err.SetError(20504, Exp.Message)
        Finally
            ' Runs on every exit path, success or error; m_baseLineId is not cleared, so after
            ' deleting the loaded baseline it still holds the deleted id.
            m_baseLineName = savedName
            m_repositoryId = savedRepositoryId
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Any opType other than kDmLogOpAdd is logged as a delete; the message is built from the
    ''' current m_baseLineName and filed against the baseline object and m_repositoryId, so callers
    ''' must set those fields before calling.
    ''' </summary>
    Private Sub AddOneLog(ByVal baseLineId As Integer, ByVal opType As CESENUM_DMLOG_OPTYPE)
        Dim log As DmLog
        log = New DmLog(m_oConnState)
        Dim title As String = ""
        Dim content As String = ""
        If opType = CESENUM_DMLOG_OPTYPE.kDmLogOpAdd Then
            title = ResourceExternal.GetText(ACDTXOM_ADD)
            content = m_err.GetErrMsg(ResourceExternal.GetText(ERR_DM_CREATEBASELINE_OK), m_baseLineName)
        Else
            title = ResourceExternal.GetText(ACDTXOM_DELETE)
            content = m_err.GetErrMsg(ResourceExternal.GetText(ERR_DM_DELETEBASELINE_OK), m_baseLineName)
        End If
        log.SaveNewLog(title, "", baseLineId, CESENUM_DMLOG_OBJTYPE.kObjIsBaseLine, opType, content, m_repositoryId)
    End Sub

    ''' <summary>
    ''' 判断基线名称是否唯一
    ''' </summary>
    ''' <param name="baseLineName">基线名称</param>
    ''' <returns>true,唯一;false,不唯一</returns>
    ''' <remarks></remarks>
    Public Function CheckNameIsUnique(ByVal baseLineName As String) As Boolean
        ' The search is limited to m_repositoryId and skips the row whose id is m_baseLineId; for
        ' example, if repository 3 holds baseline 5 "R1" and 6 "R2" and m_baseLineId is 5,
        ' checking "R1" finds no row and returns True, while checking "R2" finds row 6 and sets
        ' error 20502.
        m_err.Reset()
        Try
            Dim rs As IESRecordset
            Dim params As cESParams
            params = New cESParams
            Dim k As Integer = -1
            k = k + 1
            params.SetInt(k, FldName.kRepositoryId, m_repositoryId)

            k = k + 1
            params.SetInt(k, FldName.kBaseLineId, m_baseLineId, False, "<>")

            k = k + 1
            params.SetText(k, FldName.kBaseLineName, baseLineName)

            rs = m_oDba.SelectTable(TblName.kDmBaseLine, _
                FldName.kBaseLineId, params)
            If m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            ' A False return means either a duplicate name or a failed query; the error code in
            ' m_err distinguishes them.
            If rs.rowCount = 0 Then
                Return True
            Else
                m_err.SetError(20502, _
                    m_err.GetErrMsg(ResourceExternal.GetText(ERR_DM_BASELINENAMEEXIST), baseLineName), Me.ToString())
                Return False
            End If

        Catch comErr As System.Runtime.InteropServices.COMException
            Call m_err.SetError(comErr)
        Catch Exp As Exception
            Call m_err.SetError(20503, Exp.Message)

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Downloads the baseline currently held in m_baseLineId.
    ''' </summary>
    Public Function DownLoad(ByVal localFolder As String) As Boolean
        Return DownLoad(localFolder, m_baseLineId)
    End Function

    Public Function DownLoad(ByVal localFolder As String, _
                ByVal baseLineId As Integer) As Boolean
        ' m_err is reset before GetAllDocs, so HasError afterwards reflects only that call; a
        ' Nothing result without an error means an empty baseline, which counts as success with
        ' nothing downloaded.
        m_err.Reset()
        Try
            Dim docs As DmDocs
            Dim doc As DmDoc
            docs = GetAllDocs(baseLineId)
            If m_err.HasError() Then
                Return False
            End If

            If docs Is Nothing Then
                Return True
            End If
            If docs.count = 0 Then
                Return True
            End If

            Dim i As Integer
            doc = Nothing
            ' Each document is downloaded into the same localFolder; the first that fails ends
            ' the download with its error.
            For i = 0 To docs.count - 1
                doc = docs(i)
                If doc.DownLoad(localFolder, False) = False Then
                    ' Copies the document's own error into this object's m_err so the caller sees
                    ' why that document failed.
                    m_err.CheckExecIsOk(doc)
                    Return False
                End If

            Next


            Return True
        Catch comErr As _
            System.Runtime.InteropServices.COMException
            Call m_err.SetError(comErr)
        Catch Exp As Exception
            Call m_err.SetError(20507, Exp.Message)
        End Try
        Return False
    End Function

End Class
End Namespace
