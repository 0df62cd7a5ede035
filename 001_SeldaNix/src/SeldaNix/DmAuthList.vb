' Keeps a keyed collection of DmAuth folder-authorization entries and moves them between that
' collection and the database, through m_oDba or an accessor the caller passes in. The load
' methods turn recordset rows into DmAuth objects and fill in department names through
' LoadDeptNames when an entry has a department scope. The save methods delete a folder's existing
' authorization rows before inserting new ones, and they commit only when no accessor was passed,
' so a caller that supplies its own accessor owns the commit. Each Friend method resets m_err
' first and reports failure by returning False, with the details left in m_err.
Imports System.Runtime.InteropServices
Imports CoDBCommonLib

Namespace SeldaNix
Public Class DmAuthList
    Inherits BaseDocumentCollection(Of DmAuth)

    Public Property isInheritance As Boolean = False

    Public Sub New()
        ' The flag is set after the base constructor runs, so it overrides whatever the base set
        ' and enables lookup by key.
        MyBase.New(False, False)
        m_bCanFindByKey = True
    End Sub
    Public Sub New(ByVal connState As ESCommon.CESType_ConnState, Optional ByVal otherDb As String = "")
        MyBase.New(connState, otherDb, False, False)
        m_bCanFindByKey = True
    End Sub

    ''' <summary>
    ''' Rows are appended to whatever the list already holds, because this method does not call
    ''' Clear first. A failure after some rows are added leaves those entries in the list and
    ''' returns False.
    ''' </summary>
    Friend Function LoadAuthorizations(ByVal objId As Integer, Optional ByVal bQueryInheritance As Boolean = False) As Boolean
        Try
            m_err.Reset()
            Dim i As Integer
            i = -1

            Dim oParam As New cESParams
            Dim oAuth As DmAuth

            i = -1
            i = i + 1
            oParam.SetInt(i, C_KeyName_ObjectId, objId)

            Dim sql As String
            Dim strErr As String
            strErr = ""
            Dim oUserFilter As CoDBCommonLib.IESRecordset = Nothing
            Dim nOldFolderId As Integer = 0
            ' Picks between the inheritance query and the plain query. Both are bound to the same
            ' single ObjectId parameter in slot 0.
            sql = IIf(bQueryInheritance, SQLLoadByObjId_Inheritance, SQLLoadByObjId)
            oUserFilter = m_oDba.SelectTable(sql, "", oParam)
            If m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            ' An empty result counts as success and leaves the list unchanged.
            If oUserFilter.rowCount = 0 Then
                Return True
            End If

            Do While oUserFilter.eof = False
                If nOldFolderId = 0 Then
                    nOldFolderId = oUserFilter.fieldsInt("folder_id")
                End If
                oAuth = New DmAuth()
                oAuth.SetPropFromRs(oUserFilter)
                ' OrElse short-circuits, so department names are looked up only when deptScope is
                ' nonzero and deptIds is non-empty. Either of the first two being true skips the
                ' lookup entirely. Only a failed lookup aborts the load.
                If Not (oAuth.deptScope = 0 OrElse String.IsNullOrEmpty(oAuth.deptIds) OrElse LoadDeptNames(oAuth.deptIds, oAuth.deptNames)) Then
                    '获取部门名称列表失败
                    Return False
                End If
                Add(oAuth)
                oUserFilter.MoveNext()
            Loop
            Return True

        Catch excep As COMException
            m_err.SetError(excep)
            Return False
        Catch sysExcep As Exception
            m_err.SetError(20300, sysExcep.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 查询所有授权文件夹、ojbId字段
    ''' </summary>
    ''' <returns>boolean.</returns>
    ''' <remarks></remarks>
    Friend Function ReloadAuthorizations(ByVal bFilterType As Integer) As Boolean
        Try
            m_err.Reset()
            ' Unlike LoadAuthorizations, this method empties the list first, so a zero-row result
            ' leaves the collection empty.
            Clear()
            Dim i As Integer
            i = -1
            Dim oParam As New cESParams
            Dim oAuth As DmAuth
            i = -1
            i = i + 1
            oParam.SetInt(i, C_KeyName_BizType, bFilterType)
            Dim sql As String
            Dim strErr As String
            strErr = ""
            Dim oUserFilter As CoDBCommonLib.IESRecordset = Nothing
            Dim nOldFolderId As Integer = 0

            oUserFilter = m_oDba.SelectTable(SQLLoadAll, "", oParam)
            If m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            If oUserFilter.rowCount = 0 Then
                Return True
            End If

            oAuth = Nothing
            strErr = ""
            nOldFolderId = 0

            Do While oUserFilter.eof = False
                If nOldFolderId = 0 Then
                    nOldFolderId = oUserFilter.fieldsInt("folder_id")
                End If
                oAuth = New DmAuth()
                oAuth.SetPropFromRs(oUserFilter)
                If Not (oAuth.deptScope = 0 OrElse String.IsNullOrEmpty(oAuth.deptIds) OrElse LoadDeptNames(oAuth.deptIds, oAuth.deptNames)) Then
                    '获取部门名称列表失败
                    Return False
                End If
                Add(oAuth)
                oUserFilter.MoveNext()
            Loop
            Return True

        Catch excep As COMException
            m_err.SetError(excep)
            Return False
        Catch sysExcep As Exception
            m_err.SetError(20300, sysExcep.Message)
            Return False
        End Try
    End Function

    Friend Function LoadFolderUseAuth(ByRef folderUserAuth As DmFolderUseAuth, ByVal userId As Integer, ByVal folderId As Integer) As Boolean
        Try
            m_err.Reset()
            ' The list is cleared and folderUserAuth is reset before the query runs. When no row
            ' matches, the caller gets the Init state and True.
            Clear()
            folderUserAuth.Init()

            Dim oParam As New cESParams

            Dim i As Integer
            i = -1

            Dim strErr As String
            strErr = ""
            Dim oUserFilter As CoDBCommonLib.IESRecordset = Nothing
            i = i + 1
            oParam.SetInt(i, C_KeyName_FolderId, folderId)
            i = i + 1
            oParam.SetInt(i, C_KeyName_UserId, userId)

            ' Joining with two empty strings yields SQLLoadByFolderUserId unchanged, which is
            ' passed as the second argument alongside SQLLoadExecQuerySQL.
            oUserFilter = m_oDba.SelectTable(SQLLoadExecQuerySQL, Join(New String() {SQLLoadByFolderUserId, "", ""}, ""), oParam)
            If m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            If oUserFilter.rowCount = 0 Then
                Return True
            End If

            ' Only the recordset's current row, the first one returned, is copied into
            ' folderUserAuth.
            folderUserAuth.SetPropFromRs(oUserFilter)
            Return True

        Catch excep As COMException
            m_err.SetError(excep)
            Return False
        Catch sysExcep As Exception
            m_err.SetError(20301, sysExcep.Message)
            Return False
        End Try
    End Function

    Friend Function SaveFolderAuths(ByVal folderId As Integer, Optional ByVal dba As CoDBCommonLib.IDBAccessor = Nothing, Optional ByVal sourceFolderId As Integer = 0) As Boolean
        ' A missing accessor means this call works on m_oDba and must commit at the end. With a
        ' supplied accessor, committing is left to the caller.
        Dim needTransAction As Boolean = (dba Is Nothing)
        Try
            m_err.Reset()
            If dba Is Nothing Then
                dba = m_oDba
            End If

            Dim i As Integer
            i = -1

            Dim oParam As New cESParams
            '删除文件夹的权限
            i = -1
            i = i + 1
            oParam.SetInt(i, C_KeyName_FolderId, folderId)
            ' The folder's existing authorization rows are deleted before either branch below, so
            ' both branches replace rather than merge.
            If dba.DeleteTable(SQLDeleteAuths, oParam) = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If

            ' An empty list does not leave the folder without rights. Its authorization is instead
            ' updated from sourceFolderId, and the method jumps to the commit step, skipping the
            ' inheritance reset and the insert.
            If count = 0 Then
                '如果复制时没有权限
                '如果是自身受父文件夹影响
                '将设置为父文件夹的权限
                Dim oSourceParam As New cESParams
                Dim oTargetParam As New cESParams
                oSourceParam.SetInt(0, C_KeyName_FolderId, sourceFolderId)
                oTargetParam.SetInt(0, C_KeyName_FolderId, folderId)
                If dba.UpdateTable(SQLUpdateFolderAuthFromSource, oSourceParam, oTargetParam) = False Then
                    m_err.CheckExecIsOk(dba)
                    Return False
                End If
                GoTo DONE
            End If

            Dim oParam2 As New cESParams
            Dim oParam3 As New cESParams
            oParam2.SetInt(0, C_KeyName_IsInheritance, 0)
            oParam3.SetInt(0, C_KeyName_FolderId, folderId)
            ' Sets the folder's IsInheritance value to 0 before inserting its own entries.
            If dba.UpdateTable(SQLUpdateFolderAuth, oParam2, oParam3) = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If

            ' New entries (authId 0) must receive real ids before they are written, otherwise they
            ' would be inserted with authId 0.
            If PrepareSysIdForList() = False Then
                Return False
            End If

            '添加文件夹的权限
            i = -1
            Dim oParam4 As New cESParams
            ' Each entry is re-pointed at folderId and fills parameter slots 0 through 8 of the
            ' same oParam4. A single InsertTable call follows the loop. Booleans r and w are
            ' written as 1 or 0.
            For k As Integer = 0 To count - 1 Step 1
                Dim oAuth As DmAuth = Me(k)
                oAuth.folderId = folderId
                i = -1
                i = i + 1
                oParam4.SetInt(i, C_KeyName_AuthId, oAuth.authId)
                i = i + 1
                oParam4.SetInt(i, C_KeyName_FolderId, oAuth.folderId)
                i = i + 1
                oParam4.SetInt(i, C_KeyName_UserOrRole, oAuth.userOrRole)
                i = i + 1
                oParam4.SetInt(i, C_KeyName_UserId, oAuth.userId)
                i = i + 1
                oParam4.SetInt(i, C_KeyName_RoleId, oAuth.roleId)
                i = i + 1
                oParam4.SetInt(i, C_KeyName_DeptScope, oAuth.deptScope)
                i = i + 1
                oParam4.SetText(i, C_KeyName_DeptIds, oAuth.deptIds)
                i = i + 1
                oParam4.SetInt(i, C_KeyName_Read, IIf(oAuth.r, 1, 0))
                i = i + 1
                oParam4.SetInt(i, C_KeyName_Write, IIf(oAuth.w, 1, 0))
                oAuth = Nothing
            Next
            If dba.InsertTable(SQLInsert, oParam4) = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If


DONE:
            ' Reached both from the normal path and from the copy-from-source branch through GoTo
            ' DONE.
            If needTransAction Then
                If dba.CommitTrans = False Then
                    m_err.CheckExecIsOk(dba)
                    Return False
                End If
            End If

            Return True

        Catch excep As COMException
            '执行失败
            m_err.SetError(excep)
            Return False
        Catch sysExcep As Exception
            m_err.SetError(20302, sysExcep.Message)
            Return False
        End Try
    End Function
    Friend Function SaveSplitIds(ByVal folderId As Integer, ByVal authIds As String, Optional ByVal dba As CoDBCommonLib.IDBAccessor = Nothing) As Boolean
        Dim needTransAction As Boolean = (dba Is Nothing)
        Dim sqls() As String
        Dim i As Integer
        Try
            m_err.Reset()
            If dba Is Nothing Then
                dba = m_oDba
            End If

            ' An empty id list is rejected with a string-table message before anything is deleted,
            ' so the folder's rows survive this case.
            If String.IsNullOrEmpty(authIds) Then
                m_err.SetError(-1, ResourceExternal.GetText(StringTable.Strings2.GetString(2036)), ToString())
                Return False
            End If

            Dim oParam As New cESParams

            '删除文件夹的权限
            oParam.SetInt(0, C_KeyName_FolderId, folderId)
            If dba.DeleteTable(SQLDeleteAuths, oParam) = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If

            i = -1

            Dim oParam2 As New cESParams

            '复制权限
            sqls = Split(authIds, ",")
            For k As Integer = 0 To sqls.Length - 1
                i = -1
                '文件夹编号
                i = i + 1
                oParam2.SetInt(i, C_KeyName_FolderId, folderId)
                '新增权限编号
                i = i + 1
                oParam2.SetInt(i, C_KeyName_AuthId, CInt(sqls(k)))
            Next
            If dba.InsertTable(SQLInsert, oParam2) = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If


            If needTransAction Then
                If dba.CommitTrans = False Then
                    m_err.CheckExecIsOk(dba)
                    Return False
                End If
            End If

            Return True

        Catch excep As COMException
            '执行失败
            m_err.SetError(excep)
            Return False
        Catch sysExcep As Exception
            m_err.SetError(20303, sysExcep.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns two comma-separated strings in matching row order, so the n-th id pairs with the
    ''' n-th name. The DmAuth list itself is cleared and stays empty.
    ''' </summary>
    Friend Function LoadIdAndNameLists(ByVal folderId As Integer, ByRef userIds As String, ByRef userNames As String) As Boolean
        Try
            m_err.Reset()
            Clear()
            userIds = ""
            userNames = ""

            Dim oParam As New cESParams
            Dim i As Integer
            i = -1
            i = i + 1
            oParam.SetInt(i, C_KeyName_FolderId, folderId)

            Dim sql As String
            Dim strErr As String
            strErr = ""
            Dim oUserFilter As CoDBCommonLib.IESRecordset = Nothing
            Dim nOldFolderId As Integer = 0

            oUserFilter = m_oDba.SelectTable(SQLLoadUserNames, "", oParam)
            If m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            If oUserFilter.rowCount = 0 Then
                Return True
            End If


            Do While oUserFilter.eof = False
                '文件夹访问用户编号
                AppItemToList(CStr(oUserFilter.fieldsInt("user_id")), userIds, ",")
                '文件夹访问用户名称
                AppItemToList(CStr(oUserFilter.fieldsText("user_name")), userNames, ",")
                oUserFilter.MoveNext()
            Loop
            Return True

        Catch excep As COMException
            m_err.SetError(excep)
            Return False
        Catch sysExcep As Exception
            m_err.SetError(20304, sysExcep.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Normalises deptIds before building the query. For example, " 3, ,-7" becomes "3,-7": blanks
    ''' are skipped, a leading sign is allowed and invariant culture is used. A non-integer piece
    ''' makes Integer.Parse throw, which the calling load method reports as error 20300.
    ''' </summary>
    Private Function LoadDeptNames(ByVal deptIds As String, ByRef deptNames As String) As Boolean
        deptNames = ""
        Dim rs As CoDBCommonLib.IESRecordset
        Dim oParam As New cESParams
        Dim names As String
        Dim idList As New System.Collections.Generic.List(Of String)
        For Each item As String In deptIds.Split(","c)
            Dim s As String = item.Trim()
            If s.Length = 0 Then
                Continue For
            End If
            idList.Add(Integer.Parse(s, System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture))
        Next
        ' A list of only blanks or commas succeeds with deptNames left empty, and no query is run.
        If idList.Count = 0 Then
            Return True
        End If
        ' The query text is two string-table fragments wrapped around the validated id list.
        ' oParam stays empty because the ids are already in the text.
        Dim sql As String = StringTable.Strings2.GetString(2298) & String.Join(",", idList.ToArray()) & StringTable.Strings2.GetString(2394)
        rs = m_oDba.ExecQuery(sql, oParam)
        If m_err.CheckExecIsOk(m_oDba) = False Then
            Return False
        End If
        names = ""
        Do While rs.eof = False
            ' Takes the first column of each row and joins the values with a separator from the
            ' string table.
            AppItemToList(rs.fieldsText(0), names, StringTable.Strings2.GetString(2400))
            rs.MoveNext()
        Loop
        deptNames = names
        Return True
    End Function

    ''' <summary>
    ''' Gives every entry whose authId is 0 a new id from one reserved block, in list order. For
    ''' example, entries with ids 0, 15, 0 and a startId of 100 become 100, 15, 101.
    ''' </summary>
    Private Function PrepareSysIdForList() As Boolean
        Dim i, startId, offset As Integer
        Dim newCount As Integer = 0
        i = 0
        For i = 0 To count - 1
            If Me(i).authId = 0 Then
                newCount = newCount + 1
            End If
        Next
        ' When no entry is new, no block is reserved and the method returns at once.
        If newCount = 0 Then
            Return True
        End If
        startId = DBPub.GetSysId(m_oDba, CESENUM_SYSID.kSysIdAuthId, newCount)
        If m_err.CheckExecIsOk(DBPub) = False Then
            Return False
        End If
        offset = 0
        For i = 0 To count - 1
            If Me(i).authId = 0 Then
                Me(i).authId = startId + offset
                offset = offset + 1
            End If
        Next
        Return True
    End Function

End Class
End Namespace
