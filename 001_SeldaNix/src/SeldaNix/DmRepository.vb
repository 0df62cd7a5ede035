' Represents one document repository record and keeps it in step with a remote file store reached
' through NfsWrapper. Save either creates the repository or updates it, then commits through the
' shared accessor m_oDba. Creating means checking the physical path, creating its directories,
' taking an id, creating a root DmFolder, inserting the row and granting the current user manager
' rights. Delete removes the folder tree, writes a log and renames the physical directory aside.
' BackUp, CopyOnRemote, CopyLocal and UploadFromLocal size the repository with GetFilesInfo and
' optionally GetHistorySpace, compare that size with the free space the store reports, and only
' then start the transfer.
Option Strict Off
Option Explicit On
Imports ESCommon
Imports CoDBCommonLib
Imports System.Xml
Namespace SeldaNix
''' <summary>
''' Two pieces of state drive Save. m_bExistsDb, set in Init from a nonzero id and after a
''' successful commit, chooses insert or update. m_oldName, the name as last given to Init, lets the
''' update path and its log detect a rename. m_folder caches the DmFolder, so UpdateRecord only
''' loads it when InsertNew or Delete has not already set it.
''' </summary>
Public Class DmRepository
	Inherits BusinessObject
	Implements Interop.IBaseLineSource
	'主键
	Private m_repositoryId As Integer

	'文档目录名
	Private m_folderId As Integer

	'名称
	Private m_name As String

	'地址
	Private m_server As String

	'端口
	Private m_port As Integer

	'物理目录
	Private m_phyPath As String


	'详细描述
	Private m_desc As String = ""

	'创建者ID
	Private m_creatorId As Integer

	'创建者名称
	Private m_creatorName As String

	'创建时间
	Private m_createTime As Date

    '文件个数
    Private m_fileNum As Integer = 0

    '文件总大小
    Private m_fileSize As String = ""

    '目录对象
    Private m_folder As DmFolder

    'name对应的旧值
    Private m_oldName As String

    '-----------------------------------------------------
    '-- 方法和属性 --
    '-----------------------------------------------------
#Region "public 方法和属性"
    ''' <summary>
    ''' Only this constructor hands a connection state to the base class; the other constructor just
    ''' fills fields.
    ''' </summary>
    Public Sub New(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "")
        MyBase.New(connState, otherDb)
    End Sub


    ''' <summary>
    ''' Runs the parameterless base constructor implicitly and fills fields only through Init; a
    ''' repository_id of 0 yields an object that Save will insert.
    ''' </summary>
    Public Sub New(Optional ByVal repository_id As Integer = 0, Optional ByVal folder_id As Integer = 0, Optional ByVal name As String = "", Optional ByVal server As String = "", Optional ByVal port As Integer = 0, Optional ByVal phypath As String = "", Optional ByVal repository_desc As String = "", Optional ByVal creator_id As Integer = 0, Optional ByVal creator_name As String = "", Optional ByVal create_time As Date = #1/1/1900#)
        Init(repository_id, folder_id, name, server, port, phypath, repository_desc, creator_id, creator_name, create_time)
    End Sub

    ''' <summary>
    ''' Also called by SetPropFromRs, so loading a row resets the same derived state. A nonzero id
    ''' marks the object as already stored, the current name becomes the baseline for rename
    ''' detection, and the file count and size text are reset. Example: Init(5, ...) makes Save
    ''' update row 5, while Init(0, ...) makes it insert.
    ''' </summary>
    Public Sub Init(Optional ByVal repository_id As Integer = 0, Optional ByVal folder_id As Integer = 0, Optional ByVal name As String = "", Optional ByVal server As String = "", Optional ByVal port As Integer = 0, Optional ByVal phypath As String = "", Optional ByVal repository_desc As String = "", Optional ByVal creator_id As Integer = 0, Optional ByVal creator_name As String = "", Optional ByVal create_time As Date = #1/1/1900#)
        m_repositoryId = repository_id
        m_folderId = folder_id
        m_name = name
        m_server = server
        m_port = port
        m_phyPath = phypath
        m_desc = repository_desc
        m_creatorId = creator_id
        m_creatorName = creator_name
        m_createTime = create_time

        '对于主键、名称已知的属性赋值，取消此属性修改
        m_bExistsDb = (m_repositoryId <> 0)
        '对于主键、名称已知的属性赋值，取消此属性修改
        m_oldName = m_name
        m_fileNum = 0
        ' Replaces the empty default from the field declaration; GetFilesInfo overwrites it only
        ' when its query returns a row.
        m_fileSize = StringTable.Strings2.GetString(20782)
    End Sub

	'主键
	Public ReadOnly Property key() As Object Implements Interop.IBaseLineSource.key
		Get
			' Exposes the repository id, boxed as Object, for the IBaseLineSource interface.
			key = m_repositoryId
		End Get
	End Property

	Public Property repositoryId() As Integer
		Get
			repositoryId = m_repositoryId
		End Get
		Set(ByVal Value As Integer)
			m_repositoryId = Value
		End Set
	End Property

	'文档目录名
	Public Property folderId() As Integer
		Get
			folderId = m_folderId
		End Get
		Set(ByVal Value As Integer)
			m_folderId = Value
		End Set
	End Property

	'名称
	Public Property name() As String
		Get
			name = m_name
		End Get
		Set(ByVal Value As String)
			m_name = Value
		End Set
	End Property

	'地址
	Public Property server() As String
		Get
			server = m_server
		End Get
		Set(ByVal Value As String)
			m_server = Value
		End Set
	End Property

	'端口
	Public Property port() As Integer
		Get
			port = m_port
		End Get
		Set(ByVal Value As Integer)
			m_port = Value
		End Set
	End Property

	'物理目录
	Public Property phyPath() As String
		Get
			phyPath = m_phyPath
		End Get
		Set(ByVal Value As String)
			m_phyPath = Value
		End Set
	End Property


	'详细描述
	Public Property desc() As String
		Get
			desc = m_desc
		End Get
		Set(ByVal Value As String)
			m_desc = Value
		End Set
	End Property

	'创建者ID
	Public Property creatorId() As Integer
		Get
			creatorId = m_creatorId
		End Get
		Set(ByVal Value As Integer)
			m_creatorId = Value
		End Set
	End Property

	'创建者名称
	Public Property creatorName() As String
		Get
			creatorName = m_creatorName
		End Get
		Set(ByVal Value As String)
			m_creatorName = Value
		End Set
	End Property

	'创建时间
	Public Property createTime() As Date
		Get
			createTime = m_createTime
		End Get
		Set(ByVal Value As Date)
			m_createTime = Value
		End Set
	End Property

    '文件个数
    Public ReadOnly Property fileNum() As Integer
        Get
            fileNum = m_fileNum
        End Get
    End Property

    '文件总大小
    Public ReadOnly Property fileSize() As String
        Get
            fileSize = m_fileSize
        End Get
    End Property

	'建立连接
    Public Overrides Function Connect(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "") As Boolean
        ' The database connection comes first; a failure there stops before the file store is
        ' touched.
        If Not MyBase.Connect(connState, otherDb) Then
            Connect = False
            Exit Function
        End If
        ' A False from the file store connect fails only when m_err.CheckExecIsOk finds an error
        ' recorded on NfsWrapper.Instance; otherwise Connect still returns True.
        If Not NfsWrapper.Instance.Connect(connState) Then
            If Not m_err.CheckExecIsOk(NfsWrapper.Instance) Then
                Connect = False
                Exit Function
            End If
        End If
        Connect = True
    End Function

	'保存（插入或者更新）
	Public Function Save() As Boolean
		' CommitTrans below is reached only when the insert or update branch succeeded; a failing
		' step returns False with its error in m_err. If an exception is caught, Save is never
		' assigned and returns the Boolean default False.
		Try
			m_err.Reset()
			If Not m_bExistsDb Then
				If Not InsertNew(m_oDba) Then
					Save = False
					Exit Function
				End If
			Else
				' An update first probes the stored server and port with getSpace, so an
				' unreachable store blocks the database update.
				If Not CheckRemotePath() Then
					Save = False
					Exit Function
				End If
                If Not UpdateRecord(m_oDba) Then
                    Save = False
                    Exit Function
                End If
            End If
            ' On commit failure no log is written and m_bExistsDb keeps its value, so a repeated
            ' Save takes the same branch.
            If Not m_oDba.CommitTrans() Then
                m_err.CheckExecIsOk(m_oDba)
                Save = False
                Exit Function
            Else
                ' WriteSaveLog picks the create or update message from m_bExistsDb. The flag is
                ' set only after the log is written, so the message matches the branch taken above.
                Call WriteSaveLog()
                m_bExistsDb = True
                Save = True
            End If
		Catch ex As System.Runtime.InteropServices.COMException
			m_err.SetError(ex)
		Catch ex As System.Exception
			m_err.SetError(20101, ex.Message)
		End Try
	End Function

	'取得单行数据
	Public Function GetOne(ByVal repoId As Integer) As Boolean
		' Looks up one row by repository id. Zero matching rows is error 20102 naming the id, not
		' an empty success. On a match, SetPropFromRs routes the columns through Init, which marks
		' the object as stored and resets the rename baseline.
		Try
			Dim rs As IESRecordset
            m_err.Reset()
            Dim param As New cESParams
            param.SetInt(0, StringTable.Strings2.GetString(20800), repoId)
            rs = m_oDba.SelectTable(StringTable.Strings2.GetString(20830), StringTable.Strings2.GetString(20864), param)
            If Not m_err.CheckExecIsOk(m_oDba) Then
                GetOne = False
                Exit Function
            End If
            If rs.eof Then
                m_err.SetError(20102, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(20870)), repoId))
                GetOne = False
                Exit Function
            End If

            Call SetPropFromRs(rs)
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20103, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Hands the userIds string unchanged to DmAuthList.SaveSplitIds for this repository. Nothing
    ''' is passed as the accessor, unlike InsertNew, which passes the shared one, and no commit is
    ''' issued here.
    ''' </summary>
    Public Function SaveManager(ByVal userIds As String) As Boolean
        Try
            m_err.Reset()
            Dim authManager As New DmAuthList(m_oConnState)
            If Not authManager.SaveSplitIds(m_repositoryId, userIds, Nothing) Then
                m_err.CheckExecIsOk(authManager)
                SaveManager = False
                Exit Function
            Else
                SaveManager = True
                Exit Function
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20104, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Fills both ByRef strings from DmAuthList.LoadIdAndNameLists for m_repositoryId; on failure
    ''' the error recorded by DmAuthList is copied into m_err.
    ''' </summary>
    Public Function GetManager(ByRef userIds As String, ByRef userNames As String) As Boolean
        Try
            m_err.Reset()
            Dim authManager As New DmAuthList(m_oConnState)
            If Not authManager.LoadIdAndNameLists(m_repositoryId, userIds, userNames) Then
                m_err.CheckExecIsOk(authManager)
                GetManager = False
                Exit Function
            Else
                GetManager = True
                Exit Function
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20105, ex.Message)
        End Try
        Return False
    End Function

    '删除（设置删除标记）
    Public Function Delete() As Boolean
        ' bOK turns True once the folder tree is deleted. Every later failure (rename, path
        ' update, commit or an exception) returns bOK, so the caller sees True with an error
        ' recorded in m_err.
        Dim bOK As Boolean = False
        Try
            m_err.Reset()

            m_folder = New DmFolder(m_oConnState)
            ' The folder must load first; if it cannot, nothing is deleted.
            If Not m_folder.GetOne(m_folderId, CESENUM_DMFOLDER_FILTER.kFilterFolderId) Then
                m_err.CheckExecIsOk(m_folder)
                Delete = False
                Exit Function
            End If

            Dim param As New cESParams
            param.SetInt(0, StringTable.Strings2.GetString(20884), m_repositoryId)
            ' Removes rows keyed by this repository id; param is reused later as the where clause
            ' for the path update.
            m_oDba.DeleteTable(StringTable.Strings2.GetString(20914), param)

            '删除目录下所有文件
            Dim luLog As DmLog
            ' The log is built before the folder delete and passed into it, but saved only after
            ' that delete succeeds.
            luLog = CreateDeleteLog()
            If Not m_folder.Delete(m_oDba, luLog) Then
                m_err.CheckExecIsOk(m_folder)
                Delete = False
                Exit Function
            End If

            bOK = True

            luLog.Save()

            Dim rand As New Random
            ' Builds an aside name from the current path, a table string, the current tick count,
            ' a second table string and a random number from 0 to 98. Example: path P at tick T
            ' with random 42 gives P + s1 + T + s2 + 42.
            Dim newOldPath As String = m_phyPath + StringTable.Strings2.GetString(20948) + Now.Ticks.ToString() + StringTable.Strings2.GetString(20970) + rand.Next(99).ToString()
            ' Renames the repository's directory on the store to the aside name; CommitTrans is
            ' not called on this failure path.
            If Not NfsWrapper.Instance.RenameFolder(Me.repositoryId, "", newOldPath) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Delete = bOK
                Exit Function
            End If

            ' The in-memory path changes before the row does, so if the update below fails the
            ' object already holds the new path.
            m_phyPath = newOldPath

            Dim rParam As New cESParams
            rParam.SetText(0, StringTable.Strings2.GetString(20976), m_phyPath)
            ' Writes the aside path into the row selected by the repository-id where clause built
            ' earlier.
            If Not m_oDba.UpdateTable(StringTable.Strings2.GetString(21016), rParam, param) Then
                m_err.CheckExecIsOk(m_oDba)
                Delete = bOK
                Exit Function
            End If

            ' One commit follows the row delete, the folder delete and the path update, all made
            ' through m_oDba.
            If Not m_oDba.CommitTrans() Then
                m_err.CheckExecIsOk(m_oDba)
                Delete = bOK
                Exit Function
            End If

            Delete = True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20106, ex.Message)
        End Try
        Return bOK
    End Function

    '从行集设置属性
    Public Sub SetPropFromRs(ByVal rs As IESRecordset)
        ' Column order must match Init's parameter order: id, folder id, name, server, port,
        ' physical path, description, creator id, creator name, create time.
        Init(rs.fieldsInt(StringTable.Strings2.GetString(21052)), rs.fieldsInt(StringTable.Strings2.GetString(21082)), rs.fieldsText(StringTable.Strings2.GetString(21104)), rs.fieldsText(StringTable.Strings2.GetString(21116)), rs.fieldsInt(StringTable.Strings2.GetString(21132)), rs.fieldsText(StringTable.Strings2.GetString(21144)), rs.fieldsText(StringTable.Strings2.GetString(21162)), rs.fieldsInt(StringTable.Strings2.GetString(21196)), rs.fieldsText(StringTable.Strings2.GetString(21220)), rs.fieldsDate(StringTable.Strings2.GetString(21248)))
    End Sub

    '判断名称是否唯一
    Public Function CheckNameIsUnique() As Boolean
        ' Checks m_name against existing rows. For a stored object an extra condition string and
        ' m_repositoryId are passed; for a new one that argument is empty.
        Return CheckAKIsUnique(m_name, StringTable.Strings2.GetString(21274), StringTable.Strings2.GetString(21308), IIf(m_bExistsDb, StringTable.Strings2.GetString(21320), ""), m_repositoryId)
    End Function

    '判断物理目录是否合法
    Public Function CheckPhypathIsValid() As Boolean
        ' Binds the server, the path with two different suffixes, and the repository id into a
        ' query. Any returned row means the path conflicts, which sets error 20108 naming the
        ' path. Zero rows is the only True result; exceptions fall through to Return False.
        Try
            Dim param As New cESParams
            param.SetText(0, StringTable.Strings2.GetString(21350), m_server)
            param.SetText(1, StringTable.Strings2.GetString(21366), m_phyPath + StringTable.Strings2.GetString(21384))
            param.SetText(2, StringTable.Strings2.GetString(21392), m_phyPath + StringTable.Strings2.GetString(21410))
            param.SetInt(3, StringTable.Strings2.GetString(21416), m_repositoryId)
            Dim sql As String
            sql = StringTable.Strings2.GetString(21446)
            sql = sql & StringTable.Strings2.GetString(21638)
            Dim rs As IESRecordset = m_oDba.ExecQuery(sql, param)
            If (rs.rowCount = 0) Then
                CheckPhypathIsValid = True
                Exit Function
            End If

            m_err.SetError(20108, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(21684)), m_phyPath), ToString())
            CheckPhypathIsValid = False
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20107, ex.Message)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Column 0 is the file count; columns 1 to 3 are size parts weighted 1048576, 1024 and 1 in
    ''' totalSize. Example: 2, 3, 5 gives 2*1048576 + 3*1024 + 5 = 2100229. With no row, True is
    ''' returned and m_fileNum, m_fileSize and totalSize keep their previous values.
    ''' </summary>
    Public Function GetFilesInfo(Optional ByRef totalSize As Long = 0) As Boolean
        Try
            Dim param As New cESParams
            param.SetInt(0, StringTable.Strings2.GetString(21698), m_repositoryId)
            Dim sql As String
            sql = StringTable.Strings2.GetString(21728)
            sql = sql & StringTable.Strings2.GetString(21766)
            sql = sql & StringTable.Strings2.GetString(21816)
            sql = sql & StringTable.Strings2.GetString(21866)
            sql = sql & StringTable.Strings2.GetString(21914)
            sql = sql & StringTable.Strings2.GetString(21946)
            Dim rs As IESRecordset = m_oDba.ExecQuery(sql, param)
            If Not m_err.CheckExecIsOk(m_oDba) Then
                GetFilesInfo = False
                Exit Function
            End If
            If rs.eof Then
                GetFilesInfo = True
                Exit Function
            End If
            m_fileNum = rs.fieldsInt(0)
            m_fileSize = PubFunc.GetFileSizeSpec(rs.fieldsInt(1), rs.fieldsInt(2), rs.fieldsInt(3))
            ' CLng before multiplying keeps the arithmetic in Long. As Integer, a first part of
            ' 3000 would give 3000*1048576 = 3145728000, beyond the Integer maximum of 2147483647.
            totalSize = CLng(rs.fieldsInt(1)) * 1024 * 1024 + CLng(rs.fieldsInt(2)) * 1024 + rs.fieldsInt(3)
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20109, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Uses the same weighting as GetFilesInfo, over columns 0 to 2 of a different query. It sets
    ''' only totalSize and leaves it untouched when no row is returned.
    ''' </summary>
    Public Function GetHistorySpace(ByRef totalSize As Long) As Boolean
        Try
            Dim param As New cESParams
            param.SetInt(0, StringTable.Strings2.GetString(21994), m_repositoryId)
            Dim sql As String
            sql = StringTable.Strings2.GetString(22024)
            sql = sql & StringTable.Strings2.GetString(22042)
            sql = sql & StringTable.Strings2.GetString(22092)
            sql = sql & StringTable.Strings2.GetString(22142)
            sql = sql & StringTable.Strings2.GetString(22190)
            sql = sql & StringTable.Strings2.GetString(22238)
            Dim rs As IESRecordset = m_oDba.ExecQuery(sql, param)
            If Not m_err.CheckExecIsOk(m_oDba) Then
                GetHistorySpace = False
                Exit Function
            End If
            If rs.eof Then
                GetHistorySpace = True
                Exit Function
            End If
            totalSize = CLng(rs.fieldsInt(0)) * 1024 * 1024 + CLng(rs.fieldsInt(1)) * 1024 + rs.fieldsInt(2)
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20109, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Checks space, backs up the repository into Dir on the store, then saves a log. The first two
    ''' characters of Dir go into the XPath, so a shorter Dir or a missing node raises an exception
    ''' recorded as 20109. Caught exceptions leave the result at the default False.
    ''' </summary>
    Public Function BackUp(ByVal Server As String, ByVal Port As Short, ByVal Dir As String, Optional ByVal WithHis As Boolean = False) As Boolean
        Try
            Dim totalSize As Long = 0
            ' Only the size out-parameter is used here. A failed lookup aborts; an empty one
            ' leaves it at 0.
            If Not GetFilesInfo(totalSize) Then
                Return False
            End If
            If WithHis Then
                Dim tmp1 As Long = 0
                If Not GetHistorySpace(tmp1) Then
                    Return False
                End If
                totalSize += tmp1
            End If
            Dim spaceXml As String = ""
            ' Free space is read from the server and port given by the caller.
            If Not NfsWrapper.Instance.getSpace(Server, Port, spaceXml) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(spaceXml)
            ' The first two characters of Dir pick the node whose attribute holds the free space;
            ' the rest of Dir plays no part in the lookup.
            Dim xe As XmlElement = doc.SelectSingleNode(StringTable.Strings2.GetString(22286) + Dir.Substring(0, 2) + StringTable.Strings2.GetString(22322))
            Dim freeSpace As Long = CLng(xe.GetAttribute(StringTable.Strings2.GetString(22330)))
            ' freeSpace is divided by 1024 before being compared with totalSize. Example:
            ' 2150000000 / 1024 = 2099609.375, which is below 2100229, so error 20112 is set and
            ' nothing is transferred.
            If freeSpace / 1024 < totalSize Then
                m_err.SetError(20112, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(22352)), Dir), ToString())
                Return False
            End If
            If Not NfsWrapper.Instance.backRepository(Me.m_repositoryId, Dir, WithHis) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            ' Among the transfer methods only BackUp writes a log, and only after the store
            ' reports success.
            Call CreateBackupLog(Dir).Save()
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20109, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the same size and space checks as BackUp against the caller's server and port, then
    ''' calls copyOnRepository; no log is written.
    ''' </summary>
    Public Function CopyOnRemote(ByVal Server As String, ByVal Port As Short, ByVal Dir As String, Optional ByVal WithHis As Boolean = False) As Boolean
        Try
            Dim totalSize As Long = 0
            If Not GetFilesInfo(totalSize) Then
                Return False
            End If
            If WithHis Then
                Dim tmp1 As Long = 0
                If Not GetHistorySpace(tmp1) Then
                    Return False
                End If
                totalSize += tmp1
            End If
            Dim spaceXml As String = ""
            If Not NfsWrapper.Instance.getSpace(Server, Port, spaceXml) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(spaceXml)
            Dim xe As XmlElement = doc.SelectSingleNode(StringTable.Strings2.GetString(22366) + Dir.Substring(0, 2) + StringTable.Strings2.GetString(22402))
            Dim freeSpace As Long = CLng(xe.GetAttribute(StringTable.Strings2.GetString(22410)))
            If freeSpace / 1024 < totalSize Then
                m_err.SetError(20112, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(22432)), Dir), ToString())
                Return False
            End If
            If Not NfsWrapper.Instance.copyOnRepository(Me.m_repositoryId, Dir, WithHis) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20109, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the same checks, but free space always comes from a host named in the string table on
    ''' port 7778, whatever Server and Port say. copyToRepository then receives only the id, Dir and
    ''' WithHis.
    ''' </summary>
    Public Function CopyLocal(ByVal Server As String, ByVal Port As Short, ByVal Dir As String, Optional ByVal WithHis As Boolean = False) As Boolean
        Try
            Dim totalSize As Long = 0
            If Not GetFilesInfo(totalSize) Then
                Return False
            End If
            If WithHis Then
                Dim tmp1 As Long = 0
                If Not GetHistorySpace(tmp1) Then
                    Return False
                End If
                totalSize += tmp1
            End If
            Dim spaceXml As String = ""
            If Not NfsWrapper.Instance.getSpace(StringTable.Strings2.GetString(22446), 7778, spaceXml) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(spaceXml)
            Dim xe As XmlElement = doc.SelectSingleNode(StringTable.Strings2.GetString(22468) + Dir.Substring(0, 2) + StringTable.Strings2.GetString(22504))
            Dim freeSpace As Long = CLng(xe.GetAttribute(StringTable.Strings2.GetString(22512)))
            If freeSpace / 1024 < totalSize Then
                m_err.SetError(20112, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(22534)), Dir), ToString())
                Return False
            End If
            If Not NfsWrapper.Instance.copyToRepository(Me.m_repositoryId, Dir, WithHis) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20109, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the same checks against the caller's server; it is the only transfer method that passes
    ''' Server and Port on to the store call.
    ''' </summary>
    Public Function UploadFromLocal(ByVal Server As String, ByVal Port As Short, ByVal Dir As String, Optional ByVal WithHis As Boolean = False) As Boolean
        Try
            Dim totalSize As Long = 0
            If Not GetFilesInfo(totalSize) Then
                Return False
            End If
            If WithHis Then
                Dim tmp1 As Long = 0
                If Not GetHistorySpace(tmp1) Then
                    Return False
                End If
                totalSize += tmp1
            End If
            Dim spaceXml As String = ""
            If Not NfsWrapper.Instance.getSpace(Server, Port, spaceXml) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(spaceXml)
            Dim xe As XmlElement = doc.SelectSingleNode(StringTable.Strings2.GetString(22548) + Dir.Substring(0, 2) + StringTable.Strings2.GetString(22584))
            Dim freeSpace As Long = CLng(xe.GetAttribute(StringTable.Strings2.GetString(22592)))
            If freeSpace / 1024 < totalSize Then
                m_err.SetError(20112, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(22614)), Dir), ToString())
                Return False
            End If
            If Not NfsWrapper.Instance.UploadRepository(Me.m_repositoryId, Server, Port, Dir, WithHis) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As System.Exception
            m_err.SetError(20109, ex.Message)
        End Try
    End Function

#End Region

    '-----------------------------------------------------
    '-- 内部辅助方法 --
    '-----------------------------------------------------
#Region "private 方法"
    '保存数据
    Private Function InsertNew(ByVal b As CoDBCommonLib.IDBAccessor) As Boolean
        '判断物理目录是否合法
        If Not CheckPhypathIsValid() Then
            ' The steps run in a fixed order; a path already in use stops the insert before any
            ' directory, id or row is created.
            InsertNew = False
            Exit Function
        End If

        '新建物理目录
        If Not CreatePhyPath() Then
            ' Directories are created before any database work; if a later step fails they remain
            ' on the store.
            InsertNew = False
            Exit Function
        End If

        '生成ID
        If m_repositoryId = 0 Then
            ' A preset nonzero id is kept; only 0 draws a new id from DBPub.GetSysId.
            m_repositoryId = DBPub.GetSysId(m_oDba, CESENUM_SYSID.kSysIdDmRepoId, 1)
            If Not m_err.CheckExecIsOk(DBPub) Then
                InsertNew = False
                Exit Function
            End If
        End If

        '保存目录信息
        m_folder = New DmFolder(m_oConnState)
        ' The root folder takes the repository name and uses the same accessor b. Its id must be
        ' known before InsertRecord so that the row can reference it.
        If Not m_folder.NewRoot(m_name, b) Then
            m_err.CheckExecIsOk(m_folder)
            InsertNew = False
            Exit Function
        End If
        m_folderId = m_folder.folderId

        '-----------------------------
        '--- 插入一条新数据 ---
        '-----------------------------
        If Not InsertRecord(b) Then
            InsertNew = False
            Exit Function
        End If

        Dim daListManager As DmAuthList = New DmAuthList(m_oConnState)
        ' The creating user becomes the first manager, passed as its id converted to text, the
        ' same string form SaveManager hands over.
        If Not daListManager.SaveSplitIds(m_repositoryId, CStr(m_oConnState.userId), b) Then
            m_err.CheckExecIsOk(daListManager)
            InsertNew = False
            Exit Function
        End If
        InsertNew = True
    End Function

    '数据库插入新数据
    Private Function InsertRecord(ByVal b As CoDBCommonLib.IDBAccessor) As Boolean
        '设置创建者
        m_creatorId = m_oConnState.userId
        ' Creator fields come from the connection state, overriding whatever Init stored.
        m_creatorName = m_oConnState.userName

        Dim pn As Integer = -1
        Dim param As New cESParams
        ' pn starts at -1 and is incremented before each bind, giving indexes 0 to 9.
        pn = pn + 1 : param.SetInt(pn, StringTable.Strings2.GetString(22628), Me.m_repositoryId)
        pn = pn + 1 : param.SetInt(pn, StringTable.Strings2.GetString(22658), m_folderId)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22680), m_name)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22692), m_server)
        pn = pn + 1 : param.SetInt(pn, StringTable.Strings2.GetString(22708), m_port)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22720), m_phyPath)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22738), m_desc)
        pn = pn + 1 : param.SetInt(pn, StringTable.Strings2.GetString(22772), m_creatorId)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22796), m_creatorName)
        ' The create time is bound as a DBMS-specific function expression from SqlFuncDateTime
        ' rather than m_createTime; only this bind passes the extra True argument.
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22824), Me.DBPub.SqlFuncDateTime(b.DBMSType), True)
        If Not b.InsertTable(StringTable.Strings2.GetString(22850), param) Then
            m_err.CheckExecIsOk(b)
            InsertRecord = False
            Exit Function
        End If
        InsertRecord = True
    End Function

    '更新数据库已有数据
    Private Function UpdateRecord(ByVal b As CoDBCommonLib.IDBAccessor) As Boolean
        '-----------------------------
        '--- 更新一条数据 ---
        '-----------------------------
        Dim pn As Integer = -1
        ' Only name, port and description are written here; server and physical path are not,
        ' while saveTransfer writes both.
        Dim param As New cESParams
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22884), m_name)
        pn = pn + 1 : param.SetInt(pn, StringTable.Strings2.GetString(22896), m_port)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(22908), m_desc)
        Dim whereParam As New cESParams
        whereParam.SetInt(0, StringTable.Strings2.GetString(22942), Me.m_repositoryId)
        ' Success is judged afterwards through m_err.CheckExecIsOk on the accessor.
        b.UpdateTable(StringTable.Strings2.GetString(22972), param, whereParam)
        If Not m_err.CheckExecIsOk(b) Then
            UpdateRecord = False
            Exit Function
        End If
        ' A rename also renames the root folder; the comparison is against the name last given to
        ' Init.
        If m_name <> m_oldName Then
            '目录
            If m_folder Is Nothing Then
                ' Loaded on demand when Save runs on an object that has not gone through InsertNew
                ' or Delete.
                m_folder = New DmFolder(m_oConnState)
                If Not m_folder.GetOne(m_folderId, CESENUM_DMFOLDER_FILTER.kFilterFolderId) Then
                    m_err.CheckExecIsOk(m_folder)
                    Return False
                End If
            End If
            m_folder.folderName = m_name
            If Not m_folder.UpdateFolder(b) Then
                m_err.CheckExecIsOk(m_folder)
                UpdateRecord = False
                Exit Function
            End If
        End If

        UpdateRecord = True
    End Function

    '用于名称冲突时的事先更改后保存
    Public Function saveTransfer() As Boolean
        ' Writes name, server, port, physical path and description in one update, saves a transfer
        ' log and commits, all outside Save. m_bExistsDb and m_oldName are not touched.
        Dim pn As Integer = -1
        Dim param As New cESParams
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(23006), m_name)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(23018), m_server)
        pn = pn + 1 : param.SetInt(pn, StringTable.Strings2.GetString(23034), m_port)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(23046), m_phyPath)
        pn = pn + 1 : param.SetText(pn, StringTable.Strings2.GetString(23064), m_desc)
        Dim whereParam As New cESParams
        whereParam.SetInt(0, StringTable.Strings2.GetString(23098), Me.m_repositoryId)
        m_oDba.UpdateTable(StringTable.Strings2.GetString(23128), param, whereParam)
        If Not m_err.CheckExecIsOk(m_oDba) Then
            Return (False)
        End If

        '日志
        Dim log As DmLog
        ' The log is saved before CommitTrans is called.
        log = CreateTransferLog()
        log.Save()

        If Not m_oDba.CommitTrans Then
            m_err.CheckExecIsOk(m_oDba)
            Return False
        End If
        Return True
    End Function

    '检查远程服务器是否可用
    Private Function CheckRemotePath() As Boolean
        ' getSpace serves only as a reachability probe; the returned XML is discarded.
        Dim spaceXml As String = ""
        If Not NfsWrapper.Instance.getSpace(m_server, m_port, spaceXml) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            CheckRemotePath = False
            Exit Function
        End If
        Return True
    End Function

    '创建物理目录（包括子目录）
    Private Function CreatePhyPath() As Boolean
        ' Creates the root path with an empty sub path, then three subdirectories named in the
        ' string table. The first failure stops the rest and leaves the earlier directories in
        ' place.
        If Not NfsWrapper.Instance.Mk(m_server, m_port, m_phyPath, "") Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If
        '创建物理目录下其他子目录
        If Not NfsWrapper.Instance.Mk(m_server, m_port, m_phyPath, StringTable.Strings2.GetString(23162)) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If
        If Not NfsWrapper.Instance.Mk(m_server, m_port, m_phyPath, StringTable.Strings2.GetString(23176)) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If
        If Not NfsWrapper.Instance.Mk(m_server, m_port, m_phyPath, StringTable.Strings2.GetString(23194)) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If
        Return True
    End Function

    '写创建日志
    Private Sub WriteSaveLog()
        ' Runs after the commit and before m_bExistsDb is set. False here yields a create log
        ' formatted with the name; True yields an update log.
        Dim log As New DmLog(m_oConnState)
        If Not m_bExistsDb Then
            log.SaveNewLog(ResourceExternal.GetText(StringTable.Strings2.GetString(23214)), "", m_repositoryId, CESENUM_DMLOG_OBJTYPE.kObjIsRepository, CESENUM_DMLOG_OPTYPE.kDmLogOpCreate, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(23228)), m_name), m_repositoryId, StringTable.Strings2.GetString(23242) & m_folderId & StringTable.Strings2.GetString(23248))
        Else
            Dim msg As String
            msg = ResourceExternal.GetText(StringTable.Strings2.GetString(23254))
            ' On rename an extra table text is appended; old and new names are passed to GetErrMsg
            ' whether or not the name changed.
            If m_name <> m_oldName Then
                msg = msg + ResourceExternal.GetText(StringTable.Strings2.GetString(23268))
            End If
            msg = m_err.GetErrMsg(msg, m_oldName, m_name)

            log.SaveNewLog(ResourceExternal.GetText(StringTable.Strings2.GetString(23282)), "", m_repositoryId, CESENUM_DMLOG_OBJTYPE.kObjIsRepository, CESENUM_DMLOG_OPTYPE.kDmLogOpUpdate, msg, m_repositoryId, StringTable.Strings2.GetString(23296) & m_folderId & StringTable.Strings2.GetString(23302))
        End If
    End Sub

    '写删除日志
    Private Function CreateDeleteLog() As DmLog
        ' Built with NewLog but not saved; Delete saves it after the folder delete succeeds,
        ' unlike WriteSaveLog, which uses SaveNewLog.
        Dim log As New DmLog(m_oConnState)
        log.NewLog(ResourceExternal.GetText(StringTable.Strings2.GetString(23308)), "", m_repositoryId, CESENUM_DMLOG_OBJTYPE.kObjIsRepository, CESENUM_DMLOG_OPTYPE.kDmLogOpDeleteTrue, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(23322)), m_name), m_repositoryId, StringTable.Strings2.GetString(23336) & m_folderId & StringTable.Strings2.GetString(23342))
        CreateDeleteLog = log
    End Function

    '写物理目录删除日志
    Private Function CreateBackupLog(ByVal bskdir As String) As DmLog
        ' Returned unsaved for BackUp to save; the message arguments are the repository name and
        ' the backup directory.
        Dim log As New DmLog(m_oConnState)
        log.NewLog(ResourceExternal.GetText(StringTable.Strings2.GetString(23348)), "", m_repositoryId, CESENUM_DMLOG_OBJTYPE.kObjIsRepository, CESENUM_DMLOG_OPTYPE.kDmLogOpDeletePhyPathTure, m_err.GetErrMsg(ResourceExternal.GetText(StringTable.Strings2.GetString(23362)), m_name, bskdir), m_repositoryId, StringTable.Strings2.GetString(23376) & m_folderId & StringTable.Strings2.GetString(23382))
        CreateBackupLog = log
    End Function

    '写日志
    Private Function CreateTransferLog() As DmLog
        ' The texts come from GetSectionText; the message takes name, server and physical path as
        ' they stand after the transfer update.
        Dim log As New DmLog(m_oConnState)
        log.NewLog(ResourceExternal.GetSectionText(StringTable.Strings2.GetString(23388), StringTable.Strings2.GetString(23396)), "", m_repositoryId, CESENUM_DMLOG_OBJTYPE.kObjIsRepository, CESENUM_DMLOG_OPTYPE.kDmLogOpTransfer, m_err.GetErrMsg(ResourceExternal.GetSectionText(StringTable.Strings2.GetString(23412), StringTable.Strings2.GetString(23426)), m_name, m_server, m_phyPath), m_repositoryId, StringTable.Strings2.GetString(23474) & m_folderId & StringTable.Strings2.GetString(23480))
        CreateTransferLog = log
    End Function

#End Region


End Class


End Namespace
