' Represents one document-management folder row: it holds the folder's identity, path and parent
' fields, loads them from DM_FOLDER joined to its repository and parent rows, and writes them
' back. Save chooses between insert and update using m_bExistsDb. Init sets that flag from whether
' the id is non-zero, and Save sets it after a successful commit. An insert allocates an id when
' needed and adds a default privilege row on the same accessor. Delete checks the current user's
' write right and checked-out documents under the path, validates every contained document,
' removes folder and user rows, commits, and then logs and removes stored files. Failures are
' recorded in m_err and reported as False rather than thrown.
Imports System.Runtime.InteropServices
Imports CoDBCommonLib
Imports ESCommon

Namespace SeldaNix
''' <summary>
''' Exposes the folder id as the key of IBaseLineSource.
''' </summary>
Public Class DmFolder
    Inherits BusinessObject
    Implements Interop.IBaseLineSource

    Dim m_nFolderId As Integer 'folder ID
    Dim m_sFolderName As String 'folder name
    Dim m_nParentFolderId As Integer 'parentfolder ID
    ''' <summary>
    ''' Used as a prefix: Delete, HasCheckedOutDoc and checkHasCheckOut append % to it to reach this
    ''' folder and everything beneath its path.
    ''' </summary>
    Dim m_sPathId As String 'folder path id
    Dim m_sPathName As String 'folder path name
    ''' <summary>
    ''' The initializer only matters for the connection-state constructor, which does not call Init;
    ''' Init overwrites it otherwise.
    ''' </summary>
    Dim m_nFolderLevel As Integer = 0 'folder level
    ''' <summary>
    ''' A value of 1 makes GetAuthOnDesign also load inherited authorizations. InsertFolder always
    ''' stores 1 for a new folder.
    ''' </summary>
    Dim m_nInheritSuper As Integer 'inherit_super
    Dim m_sParentFolderName As String 'parent folder name of this folder
    Dim m_sParentPathId As String 'parent folder path id
    Dim m_sParentPathName As String 'parent folder path name
    Dim m_nRepositoryId As Integer 'repository ID
    Dim m_sRepositoryName As String 'repository name
    ''' <summary>
    ''' A snapshot taken by Init. WriteSaveLog compares it with the current name to tell whether an
    ''' update was a rename.
    ''' </summary>
    Dim m_sOrgFolderName As String 'folder name as loaded
    ''' <summary>
    ''' Created lazily by EnsureAuthList or supplied through the auth property. SaveAuth uses it
    ''' without creating it.
    ''' </summary>
    Dim m_oAuth As DmAuthList
    ''' <summary>
    ''' Starts with read and write both true. GetUseAuth replaces it with the object it loaded.
    ''' </summary>
    Dim m_oUseAuth As DmFolderUseAuth = New DmFolderUseAuth(True, True)
    ''' <summary>
    ''' GetOne clears and refills this list, and GetOneByFilters turns each entry into a query
    ''' condition.
    ''' </summary>
    Dim m_oFilters As BoFilters(Of CESENUM_DMFOLDER_FILTER) = New BoFilters(Of CESENUM_DMFOLDER_FILTER)

#Region "Init"
    ''' <summary>
    ''' Binds the base object to the document database, or to otherDb when one is given. Init is not
    ''' called here, so the object must be filled through Init, GetOne or SetPropFromRs before Save.
    ''' </summary>
    Public Sub New(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "")
        MyBase.New(connState, DbCode_Doc, otherDb)
    End Sub
    ''' <summary>
    ''' Every argument goes straight to Init, so passing a non-zero folderId marks the object as
    ''' already stored, and the next Save updates instead of inserting.
    ''' </summary>
    Public Sub New(Optional ByVal folderId As Integer = 0, Optional ByVal folderName As String = "", Optional ByVal parentFolderId As Integer = 0, _
                   Optional ByVal pathId As String = "", Optional ByVal pathName As String = "", Optional ByVal folder_level As Integer = 0, Optional ByVal parentFolderName As String = "", _
                   Optional ByVal parentPathId As String = "", Optional ByVal parentPathName As String = "", Optional ByVal repository_id As Integer = 0, Optional ByVal repository_name As String = "", _
                   Optional ByVal inherit_Super As Integer = 0)
        Init(folderId, folderName, parentFolderId, pathId, pathName, folder_level, parentFolderName, parentPathId, parentPathName, repository_id, repository_name, inherit_Super)
    End Sub

    ''' <summary>
    ''' Resets every field at once. An omitted argument returns its field to the default rather than
    ''' keeping the old value. For example, NewRoot calls Init(folderName:=name), which leaves id 0
    ''' and parent 0, so isRoot is True and m_bExistsDb is False.
    ''' </summary>
    Public Sub Init(Optional ByVal folderId As Integer = 0, Optional ByVal folderName As String = "", Optional ByVal parentFolderId As Integer = 0, _
                  Optional ByVal pathId As String = "", Optional ByVal pathName As String = "", Optional ByVal folder_level As Integer = 0, Optional ByVal parentFolderName As String = "", _
                  Optional ByVal parentPathId As String = "", Optional ByVal parentPathName As String = "", Optional ByVal repository_id As Integer = 0, Optional ByVal repository_name As String = "", _
                  Optional ByVal inherit_Super As Integer = 0)
        m_nFolderId = folderId
        m_sFolderName = folderName
        m_nParentFolderId = parentFolderId
        m_sPathId = pathId
        m_sPathName = pathName
        m_nFolderLevel = folder_level
        m_nInheritSuper = inherit_Super
        m_sParentFolderName = parentFolderName
        m_sParentPathId = parentPathId
        m_sParentPathName = parentPathName
        m_nRepositoryId = repository_id
        m_sRepositoryName = repository_name
        m_bExistsDb = (m_nFolderId <> 0)  '用于区别当前folder对象是还没有创建但已有分配的folderId，还是已是数据库中有记录的folder
        ' This baseline is what WriteSaveLog later checks for a rename.
        m_sOrgFolderName = m_sFolderName
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The id is returned boxed as Object, because that is what the interface declares.
    ''' </summary>
    Public ReadOnly Property key() As Object Implements Interop.IBaseLineSource.key
        Get
            key = m_nFolderId
        End Get
    End Property

    Public Property folderId() As Integer
        Get
            Return m_nFolderId
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an id does not touch m_bExistsDb. A new object given an id here is still
            ' inserted on Save, and InsertFolder then keeps that id instead of allocating one.
            m_nFolderId = Value
        End Set
    End Property

    Public Property folderName() As String
        Get
            Return m_sFolderName
        End Get
        Set(ByVal Value As String)
            m_sFolderName = Value
        End Set
    End Property


    Public Property parentFolderId() As Integer
        Get
            Return m_nParentFolderId
        End Get
        Set(ByVal Value As Integer)
            m_nParentFolderId = Value
        End Set
    End Property

    Public Property pathId() As String
        Get
            Return m_sPathId
        End Get
        Set(ByVal Value As String)
            m_sPathId = Value
        End Set
    End Property

    Public Property pathName() As String
        Get
            Return m_sPathName
        End Get
        Set(ByVal Value As String)
            m_sPathName = Value
        End Set
    End Property

    Public Property parentFolderName() As String
        Get
            Return m_sParentFolderName
        End Get
        Set(ByVal Value As String)
            m_sParentFolderName = Value
        End Set
    End Property

    Public Property parentPathId() As String
        Get
            Return m_sParentPathId
        End Get
        Set(ByVal Value As String)
            m_sParentPathId = Value
        End Set
    End Property

    Public Property parentPathName() As String
        Get
            Return m_sParentPathName
        End Get
        Set(ByVal Value As String)
            m_sParentPathName = Value
        End Set
    End Property

    Public Property folderLevel() As Integer
        Get
            Return m_nFolderLevel
        End Get
        Set(ByVal Value As Integer)
            m_nFolderLevel = Value
        End Set
    End Property

    Public Property repositoryId() As Integer
        Get
            Return m_nRepositoryId
        End Get
        Set(ByVal Value As Integer)
            m_nRepositoryId = Value
        End Set
    End Property

    Public Property repositoryName() As String
        Get
            Return m_sRepositoryName
        End Get
        Set(ByVal Value As String)
            m_sRepositoryName = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given and passed to SaveFolderAuths. GetAuthOnDesign treats only 1 as inheriting.
    ''' </summary>
    Public Property Inherit_Super() As Integer
        Get
            Inherit_Super = m_nInheritSuper
        End Get
        Set(ByVal Value As Integer)
            m_nInheritSuper = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing is ignored and the previous list is kept. Any other list is adopted and
    ''' connected on this object's connection state if it is not yet connected.
    ''' </summary>
    Public Property auth() As DmAuthList
        Get
            Return m_oAuth
        End Get
        Set(ByVal Value As DmAuthList)
            If Value Is Nothing Then
                Exit Property
            End If
            m_oAuth = Value
            If m_oAuth.connected = False Then
                m_oAuth.Connect(m_oConnState)
            End If
        End Set
    End Property
    ''' <summary>
    ''' A parent id of 0 is the root marker, which matches how InsertFolder and UpdateFolder flag a
    ''' zero parent id.
    ''' </summary>
    Public ReadOnly Property isRoot() As Boolean
        Get
            Return (m_nParentFolderId = 0)
        End Get
    End Property
    Public ReadOnly Property useAuth() As DmFolderUseAuth
        Get
            Return m_oUseAuth
        End Get
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' InsertFolder or UpdateFolder writes on m_oDba without committing. This method then commits,
    ''' logs and marks the row as stored. Any failing step returns False with m_err set, and
    ''' exceptions are captured into m_err with code 20001 or the COM error.
    ''' </summary>
    Public Function Save() As Boolean
        Try
            m_err.Reset()
            Dim ret As Boolean
            If m_bExistsDb = False Then
                ret = InsertFolder(m_oDba)
            Else
                ret = UpdateFolder(m_oDba)
            End If
            If Not ret Then
                Return False
            End If

            ' The folder row, and for a new folder its default privilege row, are written on the
            ' same accessor and committed together here.
            If Not m_oDba.CommitTrans() Then
                ' The commit failure is recorded with this object's ToString as context.
                m_err.CheckExecIsOk(m_oDba, ToString)
                Return False
            End If
            'blog
            WriteSaveLog()
            ' Set only after WriteSaveLog, which reads the flag to log a create or an update; the
            ' next Save then updates the row.
            m_bExistsDb = True

            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20001, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Replaces any previous filters with a single one, so each call is an independent lookup. For
    ''' example, GetOne(42) loads the folder whose id is 42. The value is converted with CInt or
    ''' CStr according to filterType, so it has to be convertible.
    ''' </summary>
    Public Function GetOne(ByVal folder As Object, Optional ByVal filterType As CESENUM_DMFOLDER_FILTER = CESENUM_DMFOLDER_FILTER.kFilterFolderId) As Boolean
        Try
            m_err.Reset()
            m_oFilters.Clear()
            m_oFilters.Add(filterType, folder)
            Return GetOneByFilters()
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20002, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' When dba is Nothing, this object's own accessor is used and its own delete log is created
    ''' and saved. When a caller supplies dba, the log argument is used as given and is not saved
    ''' here, so the caller provides it and saves it.
    ''' </summary>
    Public Function Delete(Optional ByVal dba As CoDBCommonLib.IDBAccessor = Nothing, Optional ByVal log As DmLog = Nothing) As Boolean
        Dim bUseDBA As Boolean = True
        Try
            m_err.Reset()

            'ptimization: 使用同一个DBA对象
            If dba Is Nothing Then
                bUseDBA = False
                dba = m_oDba
            End If

            '用户是否有删除此目录的权限
            If CheckDeleteAuth() = False Then
                Return False
            End If
            '检查子文件夹是否有检出的
            Dim bHasCheckOut As Boolean = True
            If HasCheckedOutDoc(m_sPathId, bHasCheckOut) = False Then
                Return False
            End If
            If bHasCheckOut = True Then
                ''有检出文件,提示
                Me.m_err.SetError(20004, ResourceExternal.JPt21CcP5c("pU1Iou9SXrYUbnyVP"))
                Return False
            End If

            ' All documents, including those in subfolders, are loaded before any row is deleted.
            ' The same list is reused after the commit for log details and stored-file removal.
            Dim docs As DmDocs = New DmDocs(m_oConnState)
            If docs.GetAllInFolderIncludeSubDir(m_nFolderId) = False Then
                m_err.CheckExecIsOk(docs)
                Return False
            End If

            ' begin transaction
            Dim doc As DmDoc
            For Each doc In docs.list
                ' Every document is validated before anything is deleted. The first failure aborts
                ' with no rows touched.
                If doc.ValidateLocalFile(dba) = False Then
                    m_err.CheckExecIsOk(doc)
                    Return False
                End If
            Next
            '2 delete folder
            Dim pmFolder As cESParams = New cESParamsClass
            ' The path id with a trailing % is the same pattern checkHasCheckOut passes to LIKE,
            ' covering this folder and the folders under its path.
            pmFolder.SetText(0, "path_id", m_sPathId & "%", False, False)
            If dba.DeleteTable("DM_FOLDER", pmFolder) = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If

            ' User rows are removed only for this folder's own id.
            Dim strExec As String = "DELETE FROM  DM_FOLDER_USER WHERE folder_id = " & m_nFolderId

            ' The SQL carries its value inline, so the parameter set is emptied and reused as an
            ' empty argument.
            pmFolder.Clear()
            If dba.ExecSql(strExec, pmFolder) = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If

            ' Both deletes take effect together only through this commit on the chosen accessor.
            If dba.CommitTrans = False Then
                m_err.CheckExecIsOk(dba)
                Return False
            End If
            'end transaction

            'blog
            If bUseDBA = False Then
                log = CreateDeleteLog()
            End If
            For Each doc In docs.list
                doc.AddDeleteDetail(log)
                doc.DeleteStoredFile(doc.repositoryId, doc.phyurl)
            Next
            If bUseDBA = False Then
                log.Save()
            End If
            Return True


        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20003, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The return value says whether the query ran, and ret carries the answer. ret is set to True
    ''' first, so a failure leaves it meaning "checked out".
    ''' </summary>
    Public Function HasCheckedOutDoc(ByVal pathId As String, ByRef ret As Boolean) As Boolean
        Try
            ret = True
            Dim pm As cESParams = New cESParamsClass
            pm.SetInt(0, "status", 1)
            pm.SetText(1, "path_id", pathId & "%", False, False)

            ' Counts DM_DOC rows with status 1 and a path_id built from the given path plus %.
            Dim rs As IESRecordset = m_oDba.SelectTable("DM_DOC", "count(docid)", pm)
            If m_err.CheckExecIsOk(m_oDba) = False Then
                Return False
            End If
            ' Any count above zero, for example 1, sets ret to True.
            ret = (rs.fieldsInt(0) > 0)
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20012, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Init wipes all earlier state, so the object becomes a new folder with parent 0. The insert
    ''' runs on the given accessor without a commit, a log entry or a change to m_bExistsDb, which
    ''' leaves those to the caller.
    ''' </summary>
    Public Function NewRoot(ByVal name As String, ByVal dba As CoDBCommonLib.IDBAccessor) As Boolean
        Try
            m_err.Reset()
            Init(folderName:=name)
            Return InsertFolder(dba)
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20013, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Expects the column set selected by GetOneByFilters: qualified dm_folder columns plus the
    ''' aliases parent_folder_name, parent_path_id, parent_path_name and repoName. Because this goes
    ''' through Init, a loaded row with a non-zero id is marked as stored and its name is
    ''' snapshotted.
    ''' </summary>
    Public Sub SetPropFromRs(ByVal rs As IESRecordset)
        Init(rs.fieldsInt("dm_folder.folder_id"), rs.fieldsText("dm_folder.folder_name"), rs.fieldsInt("dm_folder.parent_folder_id"),
            rs.fieldsText("dm_folder.path_id"), rs.fieldsText("dm_folder.path_name"),
            rs.fieldsInt("dm_folder.folder_level"), rs.fieldsText("parent_folder_name"), rs.fieldsText("parent_path_id"), rs.fieldsText("parent_path_name"),
            rs.fieldsInt("dm_folder.repository_id"), rs.fieldsText("repoName"),
            rs.fieldsInt("dm_folder.inherit_super"))
    End Sub

    Public Sub SetUseAuthFromRs(ByVal rs As IESRecordset)
        m_oUseAuth.SetPropFromRs(rs)
    End Sub
    Friend Sub InitUseAuth(ByVal bRead As Boolean, ByVal bWrite As Boolean)
        m_oUseAuth.Init(bRead, bWrite, False)
    End Sub

    ''' <summary>
    ''' Counts folders with the same name under the same parent, where parent 0 is compared as a
    ''' literal. For a stored folder the count excludes the folder itself. For example, renaming
    ''' folder 7 under parent 3 to a name already used by folder 9 under parent 3 gives a count of 1
    ''' and error 20005.
    ''' </summary>
    Public Function CheckNameIsUnique() As Boolean
        Try
            Dim pm As cESParams = New cESParamsClass
            ' nIdx is incremented before each parameter is set, so parameters are numbered 0, 1, 2
            ' in the order the conditions are appended.
            Dim nIdx As Integer = -1
            Dim rs As IESRecordset = Nothing
            Dim sqlCheck As String = "SELECT count(*) FROM DM_FOLDER WHERE folder_name = @foldername@"
            nIdx += 1
            Dim name_ As String = m_sFolderName
            pm.SetText(nIdx, "@foldername@", name_)
            If m_nParentFolderId > 0 Then
                sqlCheck += " AND parent_folder_id = @parentId@"
                nIdx += 1
                pm.SetInt(nIdx, "@parentId@", m_nParentFolderId)
            Else
                sqlCheck += " AND parent_folder_id = 0"
            End If

            If m_bExistsDb = False Then '新建的folder
                rs = m_oDba.ExecQuery(sqlCheck, pm)

            Else
                sqlCheck += " AND folder_id <> @id@"
                nIdx += 1
                pm.SetInt(nIdx, "@id@", m_nFolderId)
                rs = m_oDba.ExecQuery(sqlCheck, pm)
            End If
            If m_err.CheckExecIsOk(m_oDba, "") = False Then
                Return False
            End If
            ' Any match, even one, fails, and the error message is formatted with the checked
            ' name.
            If rs.fieldsInt(0) > 0 Then
                Me.m_err.SetError(20005, m_err.GetErrMsg(ResourceExternal.JPt21CcP5c("pU1iojrSXBMUqVwVP"), name_), ToString)
                Return False
            End If
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20006, ex.Message)
        End Try
        Return False
    End Function

    ' get folder's use auth(including the inherit privileges in super dir)
    Public Function GetAuthOnDesign() As Boolean
        Try
            m_err.Reset()
            ' Reload first, then set the inheritance flag from inherit_super, then load the
            ' folder's own entries, and finally load the inherited entries only when the flag is
            ' on.
            EnsureAuthList()
            If m_oAuth.ReloadAuthorizations(m_nFolderId) = False Then
                m_err.CheckExecIsOk(m_oAuth)
                Return False
            End If
            Dim count As Integer = m_oAuth.count
            '2. get dir's own auth and inheritance auth for the user and his group
            m_oAuth.isInheritance = (m_nInheritSuper = 1)

            ' The second argument False loads the folder's own authorizations. The later call with
            ' True adds the inherited ones.
            If m_oAuth.LoadAuthorizations(m_nFolderId, False) = False Then
                m_err.CheckExecIsOk(m_oAuth)
                Return False
            End If
            If m_oAuth.isInheritance = True Then
                '3. if InheritaceSuperAuth = true then get its super object's auth for the user and his group
                If Not isRoot Then
                    m_oAuth.isInheritance = True
                End If
                If m_oAuth.LoadAuthorizations(m_nFolderId, True) = False Then
                    m_err.CheckExecIsOk(m_oAuth)
                    Return False
                End If
            End If

            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20007, ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' A folderId of 0 means this folder. The loaded result is returned through useAuth and also
    ''' cached in m_oUseAuth, so the useAuth property reflects the last lookup.
    ''' </summary>
    Public Function GetUseAuth(ByRef useAuth As DmFolderUseAuth, ByVal userId As Integer, Optional ByVal folderId As Integer = 0) As Boolean
        Try
            m_err.Reset()
            If folderId = 0 Then
                folderId = m_nFolderId
            End If
            EnsureAuthList()
            If m_oAuth.LoadFolderUseAuth(useAuth, userId, folderId) = False Then
                m_err.CheckExecIsOk(m_oAuth)
                Return False
            End If
            m_oUseAuth = useAuth
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20008, ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Writes the entries held in m_oAuth with the current inherit_super value. m_oAuth must
    ''' already exist, through the auth property, GetAuthOnDesign or GetUseAuth.
    ''' </summary>
    Public Function SaveAuth() As Boolean
        Try
            m_err.Reset()
            If m_oAuth.SaveFolderAuths(m_nFolderId, Nothing, m_nInheritSuper) = False Then
                m_err.CheckExecIsOk(m_oAuth)
                Return False
            End If
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20009, ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Sums the status of every document under this folder's path prefix, and a non-zero sum means
    ''' True. An exception also returns False, with error 20016 recorded, so callers need m_err to
    ''' tell "none" from a failure.
    ''' </summary>
    Function checkHasCheckOut() As Boolean
        Try
            Dim pm As CoDBCommonLib.cESParams = New CoDBCommonLib.cESParamsClass
            Dim rst As IESRecordset = Nothing
            Dim strsql As String = "select sum(status) from dm_doc where dm_doc.path_id like '" & Me.m_sPathId & "%'"
            rst = Me.m_oDba.ExecQuery(strsql, pm)
            If rst.fieldsInt(0) = 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            m_err.SetError(20016, ex.Message)
        End Try
        Return False
    End Function

#End Region

#Region "private methods"
    ''' <summary>
    ''' Turns each filter into a numbered parameter. Filter types other than folder id, path id and
    ''' path name add no condition. The first returned row is loaded into this object.
    ''' </summary>
    Private Function GetOneByFilters() As Boolean
        Try
            m_err.Reset()

            Dim pm As cESParams = New cESParamsClass
            ' This default message is used when no filter sets one.
            Dim strError As String = ResourceExternal.JPt21CcP5c("uJhhoHHnUKNknOHiguGQgq33HQRFssoYr8yZGAq5rudvn")
            Dim nIdx As Integer = -1
            If m_oFilters.count > 0 Then
                Dim i As Integer

                For i = 0 To m_oFilters.count - 1
                    With m_oFilters(i)
                        ' Overwritten on each pass, so the not-found message names the last
                        ' filter's value.
                        strError = m_err.GetErrMsg(ResourceExternal.JPt21CcP5c("UsflHIqIhfrrd1Kk3z3dEHzqJHBeuNGSQo5yGimlzfOfy"), .Value)
                        Select Case .filterType
                            Case CESENUM_DMFOLDER_FILTER.kFilterFolderId
                                nIdx = nIdx + 1
                                pm.SetInt(nIdx, "dm_folder.folder_id", CInt(.Value))
                            Case CESENUM_DMFOLDER_FILTER.kFilterPathId
                                nIdx = nIdx + 1
                                pm.SetText(nIdx, "dm_folder.path_id", CStr(.Value))
                            Case CESENUM_DMFOLDER_FILTER.kFilterPathName
                                nIdx = nIdx + 1
                                pm.SetText(nIdx, "dm_folder.path_name", CStr(.Value))
                            Case Else

                        End Select

                    End With
                Next i
            End If

            ' The left joins keep folders that have no repository or no parent row. The aliases
            ' created here are exactly what SetPropFromRs reads.
            Dim rs As IESRecordset = m_oDba.SelectTable("(DM_FOLDER LEFT JOIN DM_REPOSITORY ON DM_FOLDER.repository_id = DM_REPOSITORY.repository_id) LEFT JOIN DM_FOLDER parent On DM_FOLDER.parent_folder_id = parent.folder_id", "dm_folder.*, dm_repository.name as repoName" & ",parent.path_id as parent_path_id, parent.path_name as parent_path_name,parent.folder_name parent_folder_name ", pm)
            If m_err.CheckExecIsOk(m_oDba, ToString) = False Then
                Return False
            End If

            ' No row found becomes error 20011, carrying the filter message built above.
            If rs.eof Then
                m_err.SetError(20011, strError)
                Return False
            End If
            '有结果返回
            SetPropFromRs(rs)
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20002, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Allocates an id only when none is set, then inserts just the id, name, parent and inherit
    ''' flag. The default privilege row goes on the same accessor, so both are committed or lost
    ''' together by the caller.
    ''' </summary>
    Private Function InsertFolder(ByVal dba As CoDBCommonLib.IDBAccessor) As Boolean
        If m_nFolderId = 0 Then '文件夹id未分配
            m_nFolderId = DBPub.GetSysId(m_oDba, CESENUM_SYSID.kSysIdDmFolderId, 1)
            If m_err.CheckExecIsOk(DBPub) = False Then
                Return False
            End If
        End If

        '根据folder id 插入记录
        Dim nCountIndex As Integer = -1
        Dim pmCreateFolder As CoDBCommonLib.cESParams = New CoDBCommonLib.cESParamsClass
        nCountIndex = nCountIndex + 1
        pmCreateFolder.SetInt(nCountIndex, "folder_id", m_nFolderId)
        nCountIndex = nCountIndex + 1
        pmCreateFolder.SetText(nCountIndex, "folder_name", m_sFolderName)
        nCountIndex = nCountIndex + 1
        pmCreateFolder.SetInt(nCountIndex, "parent_folder_id", m_nParentFolderId, m_nParentFolderId = 0) 'root's parentfolder id = 0, it may be null.
        nCountIndex = nCountIndex + 1
        ' Every new folder starts out inheriting its parent's authorizations.
        pmCreateFolder.SetInt(nCountIndex, "inherit_super", 1)

        If dba.InsertTable("DM_FOLDER", pmCreateFolder) = False Then
            m_err.CheckExecIsOk(dba, ToString)
            Return False
        End If

        If InsertDefaultPrivilege(m_nFolderId, dba) = False Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the name, parent, path and level for this folder_id. Success is decided by
    ''' CheckExecIsOk on the accessor rather than by the UpdateTable result. inherit_super is not
    ''' written here, because SaveAuth passes it instead.
    ''' </summary>
    Friend Function UpdateFolder(ByVal dba As CoDBCommonLib.IDBAccessor) As Boolean
        Dim nCountIndex As Integer = -1
        Dim pmUpdate As cESParams = New cESParamsClass
        nCountIndex = nCountIndex + 1
        pmUpdate.SetText(nCountIndex, "folder_name", m_sFolderName)
        nCountIndex = nCountIndex + 1
        pmUpdate.SetInt(nCountIndex, "parent_folder_id", m_nParentFolderId, m_nParentFolderId = 0)
        nCountIndex = nCountIndex + 1
        pmUpdate.SetText(nCountIndex, "path_id", m_sPathId)
        nCountIndex = nCountIndex + 1
        pmUpdate.SetText(nCountIndex, "path_name", m_sPathName)
        nCountIndex = nCountIndex + 1
        pmUpdate.SetInt(nCountIndex, "folder_level", m_nFolderLevel)

        Dim pmWhere As cESParams = New cESParamsClass
        pmWhere.SetInt(0, "folder_id", m_nFolderId)
        dba.UpdateTable("DM_FOLDER", pmUpdate, pmWhere)

        If Not m_err.CheckExecIsOk(dba) Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Adds one row for user_group_id "0" with all seven flags set to 1, executed on the caller's
    ''' accessor inside its open work.
    ''' </summary>
    Private Function InsertDefaultPrivilege(ByVal folderId As Integer, ByVal dba As CoDBCommonLib.IDBAccessor) As Boolean
        Dim nIdx As Integer
        'insert folder_user
        Dim pm As CoDBCommonLib.cESParams = New CoDBCommonLib.cESParamsClass
        nIdx = -1
        nIdx += 1
        pm.SetInt(nIdx, "folder_id", folderId)
        nIdx += 1
        pm.SetText(nIdx, "user_group_id", "0")
        Dim sqlInsert As String = "INSERT INTO DM_FOLDER_GRIVILEGE(folder_id, user_group_id, read, write, [delete], alter_acl, customize, del_folder, edit_attr) VALUES(@folder_id@, @user_group_id@, 1, 1, 1, 1, 1, 1, 1)"

        If dba.ExecSql(sqlInsert, pm) = False Then
            m_err.CheckExecIsOk(dba)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' GetAuthOnDesign and GetUseAuth call this first, so both work on one shared list bound to
    ''' this connection.
    ''' </summary>
    Private Sub EnsureAuthList()
        If m_oAuth Is Nothing Then
            m_oAuth = New DmAuthList(m_oConnState)
        End If
    End Sub

    ''' <summary>
    ''' Uses its own list, so m_oAuth is left untouched. The use-auth starts as read and write true,
    ''' and only the loaded w flag decides the result.
    ''' </summary>
    Private Function CheckDeleteAuth() As Boolean
        Dim auths As DmAuthList = New DmAuthList(m_oConnState)
        Dim useAuth As DmFolderUseAuth = New DmFolderUseAuth(True, True)
        If auths.LoadFolderUseAuth(useAuth, m_oConnState.userId, m_nFolderId) = False Then
            m_err.CheckExecIsOk(auths)
            Return False
        End If
        If useAuth.w = False Then
            Me.m_err.SetError(20010, m_err.GetErrMsg(ResourceExternal.JPt21CcP5c("M5RaoQIIxEc41rtgtiDTFSXQfj09Bw3zn3DuA1lO4qhXiXM0b8"), m_sFolderName))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Branches on m_bExistsDb, so it must run before Save sets that flag. For a new folder with an
    ''' empty parent path id and id 15, the logged path becomes "folder_level=015=".
    ''' </summary>
    Private Sub WriteSaveLog()
        Dim newId_ As String

        Dim rwLg As DmLog = New DmLog(m_oConnState)
        If Not m_bExistsDb Then
            newId_ = CStr(IIf(String.IsNullOrEmpty(m_sParentPathId), "folder_level=0", m_sParentPathId)) & CStr(m_nFolderId) & "="
            rwLg.SaveNewLog(ResourceExternal.JPt21CcP5c("oHxI"), "", m_nFolderId, CESENUM_DMLOG_OBJTYPE.kObjIsFolder, CESENUM_DMLOG_OPTYPE.kDmLogOpInsert, m_err.GetErrMsg(ResourceExternal.JPt21CcP5c("Zr5Z1vhnSYie6spxaNGPJ3v"), m_sFolderName, m_sParentPathName), m_nRepositoryId, newId_)
        Else
            newId_ = ResourceExternal.JPt21CcP5c("6ZvWAXIyMzsWvQIChJsNX")
            ' The message template is extended only when the name differs from the snapshot taken
            ' at Init.
            If m_sFolderName <> m_sOrgFolderName Then
                newId_ = newId_ & ResourceExternal.JPt21CcP5c("1kR3JA4hYnQ85E2ZTeXi8Rgh")
            End If
            newId_ = m_err.GetErrMsg(newId_, m_sPathName, m_sFolderName)
            rwLg.SaveNewLog(ResourceExternal.JPt21CcP5c("xuIWAFxyqir4LkSWGHouG1229gn"), "", m_nFolderId, CESENUM_DMLOG_OBJTYPE.kObjIsFolder, CESENUM_DMLOG_OPTYPE.kDmLogOpUpdate, newId_, m_nRepositoryId, m_sPathId)
        End If
    End Sub

    ''' <summary>
    ''' Builds the delete log without saving it. Delete adds one detail per document and then saves
    ''' it.
    ''' </summary>
    Private Function CreateDeleteLog(Optional ByVal sWho As String = "") As DmLog
        Dim rLog As DmLog = New DmLog(m_oConnState)

        rLog.NewLog(ResourceExternal.JPt21CcP5c("Grw4okcr18N6B88UHlBvCW5shWcgt5NNpk7zrh33xoBflQzB6cMOGt4V"), sWho, m_nFolderId, CESENUM_DMLOG_OBJTYPE.kObjIsFolder, CESENUM_DMLOG_OPTYPE.kDmLogOpDelete, m_err.GetErrMsg(ResourceExternal.JPt21CcP5c("LdRoavx12Y57rdYspYf2KCfW7l6H8dMNpk7FptU4RQP7pbPMiCFj"), m_sFolderName, m_sPathName), m_nRepositoryId, m_sPathId)

        Return rLog
    End Function
#End Region
End Class
End Namespace
