' Keeps one managed document's database row, its stored file and the current user's local copy in
' step, and runs the document's lifecycle: add, download, check out, check in, cancel checkout,
' rename, change folder and delete. Database work goes through the accessor m_oDba and is
' committed with CommitTrans before the in-memory fields change, log entries are written or old
' stored files are deleted. File content moves through the shared NfsWrapper.Instance, and the
' per-user local record goes through a lazily created DmDocLocal. A random checkout token is
' written both to the database and to the local record at checkout, and check-in goes ahead only
' when the token on the object equals the one loaded from the local record. After a successful
' check-in or rename, ChgDocFile raises the in-memory revision by one, and stored file names carry
' the document id and revision.
Imports CoDBCommonLib
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESCommon

Namespace SeldaNix
''' <summary>
''' Implements IBaseLineSource only through key, which returns m_DocId. Every public operation
''' clears m_err first and reports failure by returning False with the error left in m_err, rather
''' than by throwing.
''' </summary>
Public Class DmDoc
    Inherits BusinessObject
    Implements Interop.IBaseLineSource

    ''' <summary>
    ''' Zero means the document has no database row yet. Init derives m_bExistsDb from this value,
    ''' and AddInitDmdoc allocates a new id only while it is still zero.
    ''' </summary>
    Private m_DocId As Integer = 0
    ''' <summary>
    ''' The field starts at 1, but Init's revision parameter defaults to 0. An object built with the
    ''' parameter constructor and no revision therefore holds 0 until a row is loaded or
    ''' AddInitDmdoc runs.
    ''' </summary>
    Private m_Revision As Integer = 1
    Private m_RepositoryId As Integer = 0
    Private m_FolderId As Integer = 0
    Private m_DocName As String = ""
    Private m_FilenameUser As String = ""
    ''' <summary>
    ''' Storage path of the current revision's file, built by CreateNewFileNameMacro. Download and
    ''' backup copy from it, and CheckIn, Rename and Delete remove the old stored file at this path
    ''' once their database change is committed.
    ''' </summary>
    Private m_Phyurl As String = ""
    Private m_Version As String = ""
    Private m_Crc As String = ""
    ''' <summary>
    ''' Holds a CESENUM_DMDOC_STATE value. ChgCheckOut switches it between the checked-out and
    ''' read-only states in memory, and CanCheckOutOrCancel refreshes it from the database row.
    ''' </summary>
    Private m_State As Integer = 0
    Private m_CaxDocType As Integer = 0
    Private m_Ext As String = ""

    Private m_CheckoutById As Integer = 0
    Private m_CheckoutByName As String = ""
    ''' <summary>
    ''' 1 January 1900 is the "no date" value throughout this class, in field defaults, Init
    ''' parameters, recordset fallbacks and the empty checkout date written by AddDmDoc.
    ''' </summary>
    Private m_CheckoutTime As Date = #1/1/1900#

    Private m_CreatorId As Integer = 0
    Private m_CreatorName As String = ""
    Private m_CreateTime As Date = #1/1/1900#

    Private m_LastOperatorId As Integer = 0
    Private m_LastOperatorName As String = ""
    Private m_LastOperateTime As Date = #1/1/1900#

    ''' <summary>
    ''' The three size parts are passed separately to PubFunc.GetFileSizeSpec and written to their
    ''' own columns. CheckIn fills them from PubFunc.getFileSpace before updating the row.
    ''' </summary>
    Private m_SizeG As Integer = 0
    Private m_SizeM As Integer = 0
    Private m_SizeKB As Integer = 0

    Private m_PathId As String = ""
    Private m_PathName As String = ""
    Private m_FolderName As String = ""
    Private m_RepositoryName As String = ""
    ''' <summary>
    ''' Id of the dm_file backup row. AddDmFile allocates it only while it is zero, so a value
    ''' loaded by SetPropFromRs or allocated earlier on the same object is reused as it is.
    ''' </summary>
    Private m_FileId As Integer = 0

    ''' <summary>
    ''' Local copy state for the current user. DownLoad and RefreshLocalInfo fill it, and Init
    ''' clears it, so re-initialising an object never carries over another document's local file.
    ''' </summary>
    Private m_LocalPath As String = ""
    Private m_LocalCRC As String = ""

    Private m_FileSizeSpec As String = ""
    ''' <summary>
    ''' Ids of the documents this one depends on, joined by a separator taken from the string table.
    ''' InsertDependDocs and addDependDoc convert each piece with CInt, so every piece must be
    ''' numeric.
    ''' </summary>
    Private m_DependOnDocs As String = ""
    Private m_checkOut_computer_name As String = ""
    ''' <summary>
    ''' Despite its name, this field holds the connection's IP address. It is exposed as
    ''' CheckOutComputerIp and is set from m_oConnState.ip in CheckOut.
    ''' </summary>
    Private m_checkOut_computer_id As String = ""

    ''' <summary>
    ''' Created on first use by GetDocLocal and then shared by every local-record read and write
    ''' made through this object.
    ''' </summary>
    Private m_local_docLocal As DmDocLocal
    ''' <summary>
    ''' Random token issued by PubFunc.getRandDocCheckOut at checkout. It is written to the document
    ''' row by m_UpdateCheckOutState and to the local record by DownLoad, and it is compared with
    ''' m_LocalCheckOut_kk on check-in.
    ''' </summary>
    Private m_CheckOut_kk As String
    ''' <summary>
    ''' Token read back from the local record by RefreshLocalInfo. It stays Nothing until that call.
    ''' VB string equality treats Nothing as equal to an empty string.
    ''' </summary>
    Private m_LocalCheckOut_kk As String
    ''' <summary>
    ''' Filled by RefreshLocalInfo together with the local token.
    ''' </summary>
    Private m_LocalRevision As Integer

    ''' <summary>
    ''' Use this constructor for objects that will be loaded from the database with GetOne. All
    ''' fields keep their declaration defaults until a load or Init call.
    ''' </summary>
    Public Sub New(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "")
        MyBase.New(connState, otherDb)
    End Sub


    ''' <summary>
    ''' Builds an object from known values by forwarding 29 arguments to Init. The checkout computer
    ''' name, IP and token therefore take Init's empty defaults. A non-zero doc_id makes the object
    ''' count as already stored.
    ''' </summary>
    Public Sub New(Optional ByVal doc_id As Integer = 0, Optional ByVal revision As Integer = 0, Optional ByVal repository_id As Integer = 0, Optional ByVal folder_id As Integer = 0, Optional ByVal doc_name As String = "", Optional ByVal filename_user As String = "", Optional ByVal phyurl As String = "", Optional ByVal version As String = "", Optional ByVal caxdoctype As Integer = 0, Optional ByVal operator_id As Integer = 0, Optional ByVal operator_name As String = "", Optional ByVal operate_time As Date = #1/1/1900#, Optional ByVal size_g As Integer = 0, Optional ByVal size_m As Integer = 0, Optional ByVal size_kb As Integer = 0, Optional ByVal crc As String = "", Optional ByVal state As Integer = 0, Optional ByVal ext As String = "", Optional ByVal checkout_by_id As Integer = 0, Optional ByVal checkout_by_name As String = "", Optional ByVal checkout_time As Date = #1/1/1900#, Optional ByVal creator_id As Integer = 0, Optional ByVal creator_name As String = "", Optional ByVal create_time As Date = #1/1/1900#, Optional ByVal path_id As String = "", Optional ByVal path_name As String = "", Optional ByVal folder_name As String = "", Optional ByVal repository_name As String = "", Optional ByVal file_id As Integer = 0)
        Init(doc_id, revision, repository_id, folder_id, doc_name, filename_user, phyurl, version, caxdoctype, operator_id, operator_name, operate_time, size_g, size_m, size_kb, crc, state, ext, checkout_by_id, checkout_by_name, checkout_time, creator_id, creator_name, create_time, path_id, path_name, folder_name, repository_name, file_id)
    End Sub

    ''' <summary>
    ''' Overwrites every persistent field at once. SetPropFromRs passes recordset values by
    ''' position, so adding, removing or reordering a parameter here must be mirrored there.
    ''' Otherwise values land in the wrong fields without any error.
    ''' </summary>
    Public Sub Init(Optional ByVal doc_id As Integer = 0, Optional ByVal revision As Integer = 0, Optional ByVal repository_id As Integer = 0, Optional ByVal folder_id As Integer = 0, Optional ByVal doc_name As String = "", Optional ByVal filename_user As String = "", Optional ByVal phyurl As String = "", Optional ByVal version As String = "", Optional ByVal caxdoctype As Integer = 0, Optional ByVal operator_id As Integer = 0, Optional ByVal operator_name As String = "", Optional ByVal operate_time As Date = #1/1/1900#, Optional ByVal size_g As Integer = 0, Optional ByVal size_m As Integer = 0, Optional ByVal size_kb As Integer = 0, Optional ByVal crc As String = "", Optional ByVal state As Integer = 0, Optional ByVal ext As String = "", Optional ByVal checkout_by_id As Integer = 0, Optional ByVal checkout_by_name As String = "", Optional ByVal checkout_time As Date = #1/1/1900#, Optional ByVal creator_id As Integer = 0, Optional ByVal creator_name As String = "", Optional ByVal create_time As Date = #1/1/1900#, Optional ByVal path_id As String = "", Optional ByVal path_name As String = "", Optional ByVal folder_name As String = "", Optional ByVal repository_name As String = "", Optional ByVal file_id As Integer = 0, Optional ByVal checkOut_computer_name As String = "", Optional ByVal checkOut_computer_id As String = "", Optional ByVal checkout_kk As String = "")
        m_DocId = doc_id
        m_Revision = revision
        m_RepositoryId = repository_id
        m_FolderId = folder_id
        m_DocName = doc_name
        m_FilenameUser = filename_user
        m_Phyurl = phyurl
        m_Version = version
        m_CaxDocType = caxdoctype
        m_LastOperatorId = operator_id
        m_LastOperatorName = operator_name
        m_LastOperateTime = operate_time
        m_SizeG = size_g
        m_SizeM = size_m
        m_SizeKB = size_kb
        m_Crc = crc
        m_State = state
        m_Ext = ext
        m_CheckoutById = checkout_by_id
        m_CheckoutByName = checkout_by_name
        m_CheckoutTime = checkout_time
        m_CreatorId = creator_id
        m_CreatorName = creator_name
        m_CreateTime = create_time
        m_PathId = path_id
        m_PathName = path_name
        m_FolderName = folder_name
        m_RepositoryName = repository_name
        m_FileId = file_id

        ' These are reset rather than taken as parameters. Local state must always be reloaded
        ' through RefreshLocalInfo or DownLoad for the document now held.
        m_DependOnDocs = ""
        m_LocalPath = ""
        m_LocalCRC = ""

        m_checkOut_computer_name = checkOut_computer_name
        m_checkOut_computer_id = checkOut_computer_id
        m_CheckOut_kk = checkout_kk

        ' The uniqueness checks read this flag to decide whether to add a condition on this
        ' document's own id to their queries.
        m_bExistsDb = (m_DocId <> 0)
        ' Computed only here. Later changes through sizeG, sizeM or sizeKB, including those made
        ' by CheckIn, leave fileSizeSpec unchanged until Init runs again.
        m_FileSizeSpec = PubFunc.GetFileSizeSpec(m_SizeG, m_SizeM, m_SizeKB)
    End Sub

    ''' <summary>
    ''' Identity used by IBaseLineSource consumers. It is the boxed document id, so it is 0 for a
    ''' document that has not been added.
    ''' </summary>
    Public ReadOnly Property key() As Object Implements Interop.IBaseLineSource.key
        Get
            Return m_DocId
        End Get
    End Property

    Public ReadOnly Property fileSizeSpec() As String
        Get
            Return m_FileSizeSpec
        End Get
    End Property

    Public Property docId() As Integer
        Get
            docId = m_DocId
        End Get
        Set(ByVal vNewValue As Integer)
            m_DocId = vNewValue
        End Set
    End Property

    Public Property revision() As Integer
        Get
            revision = m_Revision
        End Get
        Set(ByVal vNewValue As Integer)
            m_Revision = vNewValue
        End Set
    End Property

    Public Property repositoryId() As Integer
        Get
            repositoryId = m_RepositoryId
        End Get
        Set(ByVal vNewValue As Integer)
            m_RepositoryId = vNewValue
        End Set
    End Property

    Public Property folderId() As Integer
        Get
            folderId = m_FolderId
        End Get
        Set(ByVal vNewValue As Integer)
            m_FolderId = vNewValue
        End Set
    End Property

    Public Property docName() As String
        Get
            docName = m_DocName
        End Get
        Set(ByVal vNewValue As String)
            m_DocName = vNewValue
        End Set
    End Property

    Public Property filenameUser() As String
        Get
            filenameUser = m_FilenameUser
        End Get
        Set(ByVal vNewValue As String)
            m_FilenameUser = vNewValue
        End Set
    End Property

    Public Property phyurl() As String
        Get
            phyurl = m_Phyurl
        End Get
        Set(ByVal vNewValue As String)
            m_Phyurl = vNewValue
        End Set
    End Property

    Public Property version() As String
        Get
            version = m_Version
        End Get
        Set(ByVal vNewValue As String)
            m_Version = vNewValue
        End Set
    End Property

    Public Property crc() As String
        Get
            crc = m_Crc
        End Get
        Set(ByVal vNewValue As String)
            m_Crc = vNewValue
        End Set
    End Property

    Public Property state() As Integer
        Get
            state = m_State
        End Get
        Set(ByVal vNewValue As Integer)
            m_State = vNewValue
        End Set
    End Property

    Public Property caxDocType() As Integer
        Get
            caxDocType = m_CaxDocType
        End Get
        Set(ByVal vNewValue As Integer)
            m_CaxDocType = vNewValue
        End Set
    End Property

    Public Property ext() As String
        Get
            ext = m_Ext
        End Get
        Set(ByVal vNewValue As String)
            m_Ext = vNewValue
        End Set
    End Property

    Public Property checkoutById() As Integer
        Get
            checkoutById = m_CheckoutById
        End Get
        Set(ByVal vNewValue As Integer)
            m_CheckoutById = vNewValue
        End Set
    End Property

    Public Property checkoutByName() As String
        Get
            checkoutByName = m_CheckoutByName
        End Get
        Set(ByVal vNewValue As String)
            m_CheckoutByName = vNewValue
        End Set
    End Property

    Public Property checkoutTime() As Date
        Get
            checkoutTime = m_CheckoutTime
        End Get
        Set(ByVal vNewValue As Date)
            m_CheckoutTime = vNewValue
        End Set
    End Property

    Public Property creatorId() As Integer
        Get
            creatorId = m_CreatorId
        End Get
        Set(ByVal vNewValue As Integer)
            m_CreatorId = vNewValue
        End Set
    End Property

    Public Property creatorName() As String
        Get
            creatorName = m_CreatorName
        End Get
        Set(ByVal vNewValue As String)
            m_CreatorName = vNewValue
        End Set
    End Property

    Public Property createTime() As Date
        Get
            createTime = m_CreateTime
        End Get
        Set(ByVal vNewValue As Date)
            m_CreateTime = vNewValue
        End Set
    End Property

    Public Property lastOperatorId() As Integer
        Get
            lastOperatorId = m_LastOperatorId
        End Get
        Set(ByVal vNewValue As Integer)
            m_LastOperatorId = vNewValue
        End Set
    End Property

    Public Property lastOperatorName() As String
        Get
            lastOperatorName = m_LastOperatorName
        End Get
        Set(ByVal vNewValue As String)
            m_LastOperatorName = vNewValue
        End Set
    End Property


    Public Property lastOperateTime() As Date
        Get
            lastOperateTime = m_LastOperateTime
        End Get
        Set(ByVal vNewValue As Date)
            m_LastOperateTime = vNewValue
        End Set
    End Property

    Public Property sizeG() As Integer
        Get
            sizeG = m_SizeG
        End Get
        Set(ByVal vNewValue As Integer)
            m_SizeG = vNewValue
        End Set
    End Property

    Public Property sizeM() As Integer
        Get
            sizeM = m_SizeM
        End Get
        Set(ByVal vNewValue As Integer)
            m_SizeM = vNewValue
        End Set
    End Property

    Public Property sizeKB() As Integer
        Get
            sizeKB = m_SizeKB
        End Get
        Set(ByVal vNewValue As Integer)
            m_SizeKB = vNewValue
        End Set
    End Property

    Public Property pathId() As String
        Get
            pathId = m_PathId
        End Get
        Set(ByVal vNewValue As String)
            m_PathId = vNewValue
        End Set
    End Property

    Public Property pathName() As String
        Get
            pathName = m_PathName
        End Get
        Set(ByVal vNewValue As String)
            m_PathName = vNewValue
        End Set
    End Property

    Public Property folderName() As String
        Get
            folderName = m_FolderName
        End Get
        Set(ByVal vNewValue As String)
            m_FolderName = vNewValue
        End Set
    End Property

    Public Property repositoryName() As String
        Get
            repositoryName = m_RepositoryName
        End Get
        Set(ByVal vNewValue As String)
            m_RepositoryName = vNewValue
        End Set
    End Property

    Public Property fileId() As Integer
        Get
            fileId = m_FileId
        End Get
        Set(ByVal vNewValue As Integer)
            m_FileId = vNewValue
        End Set
    End Property

    Public Property localPath() As String
        Get
            localPath = m_LocalPath
        End Get
        Set(ByVal vNewValue As String)
            m_LocalPath = vNewValue
        End Set
    End Property

    Public Property localCRC() As String
        Get
            localCRC = m_LocalCRC
        End Get
        Set(ByVal value As String)
            m_LocalCRC = value
        End Set
    End Property

    Public Property CheckOutComputerName As String
        Get
            Return m_checkOut_computer_name
        End Get
        Set(ByVal value As String)
            m_checkOut_computer_name = value
        End Set
    End Property
    Public Property CheckOutComputerIp As String
        Get
            Return m_checkOut_computer_id
        End Get
        Set(ByVal value As String)
            m_checkOut_computer_id = value
        End Set
    End Property

    ''' <summary>
    ''' Token held on the object. CheckOut replaces it before downloading, and SetPropFromRs loads
    ''' it from the row through Init's last parameter.
    ''' </summary>
    Public Property CheckOut_kk As String
        Get
            Return m_CheckOut_kk
        End Get
        Set(ByVal value As String)
            m_CheckOut_kk = value
        End Set
    End Property
    Public Property LocalCheckOut_kk As String
        Get
            Return m_LocalCheckOut_kk
        End Get
        Set(ByVal value As String)
            m_LocalCheckOut_kk = value
        End Set
    End Property
    Public Property LocalRevision As Integer
        Get
            Return m_LocalRevision
        End Get
        Set(ByVal value As Integer)
            m_LocalRevision = value
        End Set
    End Property
    '/**
    ' * [Description:]
    ' *   从DB及nfs列出DMDOC对象，并不使用/保存为doc_folder和doc_version表
    '*/
#Region "create dmdoc v4"

    '* [Purpose:] 连接数据库
    Public Overrides Function Connect(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "") As Boolean
        ' The database connection must succeed first. Storage is connected only after that,
        ' through the shared NfsWrapper singleton.
        If Not MyBase.Connect(connState, otherDb) Then Return False

        ' Fails only when the storage connect returns False and CheckExecIsOk also reports an
        ' error on the wrapper. If the wrapper reports no error state, Connect still returns True.
        If Not NfsWrapper.Instance.Connect(connState) AndAlso Not m_err.CheckExecIsOk(NfsWrapper.Instance) Then Return False

        Return True
    End Function

    '* [Purpose:] 得到数据库中一个文档，不取文档附件。
    '*     getDocLocalInfo:
    '*       true: 文档大小、本地路径等等，
    '*       false: 只从DB取Dm_Doc表中的信息
    Public Function GetOne(ByVal docId As Integer, Optional ByVal getDocLocalInfo As Boolean = False) As Boolean
        ' Loads the row by docId, and on eof sets error 20401 with the id in the message. Because
        ' OrElse short-circuits, RefreshLocalInfo runs only when getDocLocalInfo is True. In that
        ' case a failed local lookup makes GetOne return False even though the database fields
        ' were already overwritten.
        Try
            m_err.Reset()

            Dim parms As cESParams = New cESParamsClass
            parms.SetInt(0, StringTable.Strings2.GetString(5706), docId, False, "")
            Dim rs As IESRecordset = m_oDba.SelectTable(StringTable.Strings2.GetString(5722), StringTable.Strings2.GetString(5746), parms, "", "", "")
            If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then Return False
            If rs.eof Then
                m_err.SetError(20401, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(5752)), docId), "")
                Return False
            End If

            '赋值
            Me.SetPropFromRs(rs)
            '取本地信息
            If Not getDocLocalInfo OrElse RefreshLocalInfo() Then
                Return True
            Else
                Return False
            End If
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20402, ex.Message, "")
        End Try

        Return False
    End Function

    '* [Purpose:] 从查询的记录集,取属性
    Public Sub SetPropFromRs(ByVal rs As IESRecordset)
        ' Every column is read with a typed fallback: 0 for integers, "" for text and 1900-01-01
        ' for dates. A missing or null column therefore becomes the matching "empty" value instead
        ' of throwing. The 32 values follow Init's parameter order exactly.
        Init(rs.fieldsInt(StringTable.Strings2.GetString(5766), 0),
             rs.fieldsInt(StringTable.Strings2.GetString(5782), 0),
             rs.fieldsInt(StringTable.Strings2.GetString(5802), 0),
             rs.fieldsInt(StringTable.Strings2.GetString(5832), 0),
             rs.fieldsText(StringTable.Strings2.GetString(5854), ""),
             rs.fieldsText(StringTable.Strings2.GetString(5874), ""),
             rs.fieldsText(StringTable.Strings2.GetString(5904), ""),
             rs.fieldsText(StringTable.Strings2.GetString(5920), ""),
             rs.fieldsInt(StringTable.Strings2.GetString(5938), 0),
             rs.fieldsInt(StringTable.Strings2.GetString(5962), 0),
             rs.fieldsText(StringTable.Strings2.GetString(5988), ""),
             rs.fieldsDate(StringTable.Strings2.GetString(6018), #1/1/1900#),
             rs.fieldsInt(StringTable.Strings2.GetString(6046), 0),
             rs.fieldsInt(StringTable.Strings2.GetString(6062), 0),
             rs.fieldsInt(StringTable.Strings2.GetString(6078), 0),
             rs.fieldsText(StringTable.Strings2.GetString(6094), ""),
             rs.fieldsInt(StringTable.Strings2.GetString(6104), 0),
             rs.fieldsText(StringTable.Strings2.GetString(6118), ""),
             rs.fieldsInt(StringTable.Strings2.GetString(6128), 0),
             rs.fieldsText(StringTable.Strings2.GetString(6160), ""),
             rs.fieldsDate(StringTable.Strings2.GetString(6196), #1/1/1900#),
             rs.fieldsInt(StringTable.Strings2.GetString(6226), 0),
             rs.fieldsText(StringTable.Strings2.GetString(6250), ""),
             rs.fieldsDate(StringTable.Strings2.GetString(6278), #1/1/1900#),
             rs.fieldsText(StringTable.Strings2.GetString(6304), ""),
             rs.fieldsText(StringTable.Strings2.GetString(6322), ""),
             rs.fieldsText(StringTable.Strings2.GetString(6344), ""),
             rs.fieldsText(StringTable.Strings2.GetString(6370), ""),
             rs.fieldsInt(StringTable.Strings2.GetString(6404), 0),
             rs.fieldsText(StringTable.Strings2.GetString(6422), ""),
             rs.fieldsText(StringTable.Strings2.GetString(6470), ""),
             rs.fieldsText(StringTable.Strings2.GetString(6514), ""))
    End Sub

    '检查名字是否唯一,只是根据doc_name去匹配
    Public Function CheckNameIsUnique() As Boolean
        ' Builds its query from string-table fragments, binding the document name and folder id.
        ' The result is True only when no row matches. Any match sets error 20403 naming the
        ' document.
        Try
            Dim parms As cESParams = New cESParamsClass
            Dim idx As Integer = -1, docName As String = Me.docName
            Dim rs As IESRecordset = Nothing, sSql As String
            sSql = StringTable.Strings2.GetString(6540)
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(6624), docName, False, False, "")
            sSql += StringTable.Strings2.GetString(6644)
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(6682), Me.folderId, False, "")
            ' For a document that already exists, one more fragment and the document's own id are
            ' appended. A saved document is therefore not judged against its own row.
            If Not m_bExistsDb Then
                rs = m_oDba.ExecQuery(sSql, parms, "")
            Else
                sSql += StringTable.Strings2.GetString(6704)
                idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(6740), Me.m_DocId, False, "")
                rs = m_oDba.ExecQuery(sSql, parms, "")
            End If
            If Not m_err.CheckExecIsOk(m_oDba) Then Return False

            ' Only the row count is used. One matching row is enough to fail the check.
            If rs.rowCount = 0 Then Return True

            m_err.SetError(20403, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(6756)), docName), Me.ToString)

        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20404, ex.Message, "")
        End Try
        Return False
    End Function

    '检查文件名User是否唯一
    Public Function CheckFileUserNameIsUnique() As Boolean
        ' Same pattern as CheckNameIsUnique, but it binds filenameUser instead of the document
        ' name. It uses the same error codes, 20403 for a duplicate and 20404 for an exception.
        Try
            Dim parms As cESParams = New cESParamsClass
            Dim idx As Integer = -1, FileName As String = Me.filenameUser
            Dim rs As IESRecordset = Nothing, sSql As String
            sSql = StringTable.Strings2.GetString(6770)
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(6864), FileName, False, False, "")
            sSql += StringTable.Strings2.GetString(6894)
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(6932), Me.folderId, False, "")
            If Not m_bExistsDb Then
                rs = m_oDba.ExecQuery(sSql, parms, "")
            Else
                sSql += StringTable.Strings2.GetString(6954)
                idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(6990), Me.m_DocId, False, "")
                rs = m_oDba.ExecQuery(sSql, parms, "")
            End If
            If Not m_err.CheckExecIsOk(m_oDba) Then Return False

            If rs.rowCount = 0 Then Return True

            m_err.SetError(20403, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7006)), FileName), Me.ToString)

        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20404, ex.Message, "")
        End Try
        Return False
    End Function

    '将文档加入数据库及nfs
    '    keepCheckedOut: 添加文档时是否锁定，true,表示添加时签出
    '* [Purpose:] 将文档加入数据库及nfs
    '* [Pre-conditions:]
    '*   1、上传文件的位置:repository_id，与文档里面的一样就当作这里的一样！ 
    Public Function Add(ByVal localPath As String, Optional ByVal keepCheckedOut As Boolean = False _
                        , Optional ByVal CheckOutPath As String = "", Optional ByVal dependOnDocs As String = "", Optional ByVal rcId As String = "", Optional ByVal rtId As String = "" _
                        , Optional ByVal docMatch As CesEnum_DocMatch = CesEnum_DocMatch.EveryDocHasOneRc) As Boolean

        ' Order matters. Id, revision and creator are set first, then the file is uploaded so that
        ' m_Phyurl is known, then the row is inserted, then the rc link and dependencies are
        ' added. All database writes are committed together, and only then are the log and
        ' optional checkout done.
        Try
            m_err.Reset()

            ' Replaces the accessor with a fresh one from NewDBAForRPC. All writes in this call,
            ' and in the CheckOut it may start, go through this accessor.
            m_oDba = NewDBAForRPC()

            ' Also sets revision 1 and version "1". UploadNewDocFile therefore names the stored
            ' file with revision 1.
            If Not Me.AddInitDmdoc() Then Return False

            '1. nfs上传文件
            If Not Me.UploadNewDocFile(m_RepositoryId, localPath, m_DocId _
                                    , m_Revision, m_FilenameUser, m_Phyurl) Then
                Return False
            End If

            '2. 插入数据库
            If Not Me.AddDmDoc() Then
                Return False
            End If

            ' The rc link is written only when an rc id is given. With docMatch EveryDocHasOneRc,
            ' AddRc first removes the existing rows for this document and rtId.
            If Not String.IsNullOrEmpty(rcId) Then
                '3. rc关联dm_doc
                If Not Me.AddRc(m_oDba, rcId, rtId, docMatch) Then
                    Return False
                End If
            End If

            '4. 添加依赖
            If Not Me.InsertDependDocs(dependOnDocs, m_oDba) Then Return False

            ' The row, rc link and dependency inserts become permanent together here. On failure
            ' nothing is logged, and the object still holds the newly allocated id.
            If Not m_oDba.CommitTrans Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            ' The log entry is written only after a successful commit, so a failed add leaves no
            ' log entry.
            Me.AddLog("")
            ' Checkout runs after the document exists. Its Boolean result does not change Add's
            ' return value; a checkout error stays only in m_err.
            If keepCheckedOut Then
                Me.CheckOut(CheckOutPath)

            End If

            Return True

        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20405, ex.Message, "")
        End Try
        Return False
    End Function

    '********************************************************************
    '* [Purpose:] 下载文档到指定目录
    '* [Pre-conditions:]
    '*   localFolder: 本地文件夹的路径，没有后缀
    '* [Effects:]
    '*   下载文件到本地指定目录，指定文件名在默认情况下与上传时相同
    '**********************************************************************
    Public Function DownLoad(ByVal localFolder As String, Optional ByVal IsReadOnly As Boolean = False) As Boolean
        ' The target path is localFolder, then a table-given split string, then pathName, then the
        ' name returned by PubFunc.realFileName. localPath is set before the download, so it holds
        ' the intended path even when the download fails.
        Try
            m_err.Reset()

            '1. 下载文件
            Dim newfilename As String, dllFileFullName As String

            ' AppendPathSplitChar works on this variable, adding the table-given split string
            ' before pathName is appended.
            dllFileFullName = localFolder

            PubFunc.AppendPathSplitChar(dllFileFullName, StringTable.Strings2.GetString(7020))
            dllFileFullName = dllFileFullName & Me.pathName

            '根据文件名，获取用户修改后的文件名
            newfilename = PubFunc.realFileName(Me.caxDocType, dllFileFullName, Me.filenameUser)

            '本地文件全名(本地路径+文件名)
            Me.localPath = dllFileFullName & StringTable.Strings2.GetString(7026) & newfilename

            '查询NFS，下载文件
            If Not Me.DownLoadDocFile(Me.repositoryId, dllFileFullName, newfilename, Me.phyurl) Then Return False

            '允许只读
            If IsReadOnly Then
                ' Read-only is applied only when the file actually exists at localPath. CheckOut
                ' uses this for the documents it depends on, and downloads its own document
                ' writable.
                Dim iff As New FileInfo(Me.localPath)
                If iff.Exists Then iff.IsReadOnly = True
            End If

            '更新 本地DmDocLocal信息
            If Not Me.GetDocLocal.SaveRecord(Me.docId, Me.revision, m_oConnState.userId, Me.localPath, Me.crc, Me.CheckOut_kk) Then
                m_err.CheckExecIsOk(Me.GetDocLocal)
                Return False
            End If

            ' The local record was just saved with the server CRC and the current CheckOut_kk.
            ' Setting localCRC makes the object agree with that record without a reload.
            Me.localCRC = Me.crc

            '无日志
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20406, ex.Message, "")
        End Try
        Return False
    End Function

    '* [Purpose:] 检出
    '* [Pre-conditions:]
    '*   1. 非正常流程,只要非第一次检入,不论从任何机器检入,都不能检出.
    '*   2. livelink在CheckOut时是否下载: 检出文档并下载链接的文档
    '*   3. 不论别人是否是其他机器检出的,自己连接任何机器,希望此受理都能找到,并检出到指定目录.
    '*   4. 检入后,本地有信息,需要得到检入的基本信息
    Public Function CheckOut(ByVal localFolder As String) As Boolean
        ' The steps run in this order: check state, issue token, download, write checked-out
        ' state, update memory, log, then fetch dependents. If the download fails, the database
        ' state has not changed. Failures after the state update return False, but the document
        ' stays checked out.
        Try
            m_err.Reset()

            ' Default mode refreshes revision, state and checkout owner from the database and
            ' fails with error 20417 when the document is already checked out.
            If Not Me.CanCheckOutOrCancel(m_DocId) Then Return False

            ' The token and computer details must be set before DownLoad. DownLoad saves
            ' CheckOut_kk into the local record, and m_UpdateCheckOutState writes the same token
            ' to the row. Check-in later requires the two to match.
            Me.m_CheckOut_kk = PubFunc.getRandDocCheckOut
            Me.CheckOutComputerName = m_oConnState.computerName
            Me.CheckOutComputerIp = m_oConnState.ip

            '下载文件
            If Not Me.DownLoad(localFolder, False) Then Return False

            ' Updates and commits by itself. The update is limited to this document and to a
            ' condition on its state (see m_UpdateCheckOutState).
            If Not Me.m_UpdateCheckOutState(m_DocId, CESENUM_DMDOC_STATE.kDmDocStateCheckedout) Then Return False

            ' Sets the in-memory owner to the current user, the time to now and the state to
            ' checked out, so the object matches the committed row.
            Me.ChgCheckOut(False)

            Me.AddLogCheckOut("")

            '被依赖的文档只读下载
            Dim ds As DmDocs = New DmDocs(m_oConnState, "", False)
            ' Loads every document this one is depended on by, through a separate DmDocs instance.
            ' A failure here returns False even though the checkout itself is already committed.
            If Not ds.GetAllBeDepended(m_DocId, False) Then
                m_err.CheckExecIsOk(ds)
                Return False
            End If

            For Each d As DmDoc In ds.list
                ' A failed dependent download is recorded in m_err but does not stop the loop or
                ' change the True result.
                If Not d.DownLoad(localFolder, True) Then m_err.CheckExecIsOk(d)
            Next

            Return True

        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20407, ex.Message, "")
        End Try
        Return False
    End Function

    '* [Purpose:] 取消检出，解锁.
    '* [Pre-conditions:]
    '*   1. 用户已连接到指定的数据库
    '*   2. 文档处于检出状态
    Public Function CancelCheckOut() As Boolean
        ' Cancel mode does not compare the checkout owner with the current user. The row only has
        ' to be in the checked-out condition tested there.
        Try
            m_err.Reset()

            ' Error 20418 is raised when the row is not in the state the cancel branch requires.
            If Not Me.CanCheckOutOrCancel(m_DocId, True) Then Return False

            If Not Me.m_UpdateCheckOutState(m_DocId, CESENUM_DMDOC_STATE.kDmDocStateReadonly) Then Return False

            Me.ChgCheckOut(True)

            Me.AddLogCancelCheckOut("")

            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20412, ex.Message, "")
        End Try
        Return False
    End Function

    '* [Purpose:] 检入
    '* [Advice:]
    '*   根据rc_id，及rc_type:
    '*   flow_msg：流程，查一个流程，是否经过这个节点，如果经过的话，关联这个文档，及rc信息。
    '*   flowtask_id,根据流程节点。
    '*   与rc创建人没关系！！
    '* [Pre-conditions:]
    '*   1、文件名不能含有pathSplitChar: PubFunc.InPathNoSplitChar(rsMod::GetStr("doc_name"))
    Public Function CheckIn(ByVal localPath As String, ByVal keepCheckedOut As Boolean, Optional ByVal desc As String = "", Optional ByVal rcId As String = "", Optional ByVal rtId As String = "" _
                            , Optional ByVal docMatch As CesEnum_DocMatch = CesEnum_DocMatch.EveryDocHasOneRc) As Boolean
        ' The steps run in this order: validate, back up the current file, upload the new file as
        ' revision + 1, update the row, link the rc, commit, update memory, remove the old stored
        ' file and log. If anything fails before the commit, the row keeps its old phyurl.
        Try
            m_err.Reset()
            ' A fresh accessor is used, as in Add. The backup record, row update and rc link are
            ' all committed by the single CommitTrans below.
            m_oDba = NewDBAForRPC()

            ' Check-in mode requires the row's checked-out flag, the current user as owner, and
            ' equal tokens on the object and in the local record. Callers must therefore have run
            ' RefreshLocalInfo so that LocalCheckOut_kk is loaded.
            If Not Me.CanCheckOutOrCancel(m_DocId, False, True) Then Return False

            ' Copies the current stored file to a backup name and records it in dm_file through
            ' m_oDba, before the new revision replaces it.
            If Not Me.ValidateLocalFile(m_oDba) Then Return False

            ' The current phyurl is kept so its stored file can be deleted after the commit. The
            ' folder is taken as everything before the last table-given split string in localPath.
            ' If that string is absent, Substring throws and the generic handler reports error
            ' 20408.
            Dim dllFileFullName As String = Me.phyurl
            Dim newPhyurl As String = ""
            '以最后文件名为没有版本号的，带后缀的文件名
            Dim pathname_ As String = localPath.Substring(0, localPath.LastIndexOf(StringTable.Strings2.GetString(7032)))
            ' The uploaded file is named for revision + 1, and its new storage path comes back in
            ' newPhyurl. The in-memory revision is raised only later, by ChgDocFile.
            Dim newFilename As String = PubFunc.realFileName(Me.caxDocType, pathname_, Me.filenameUser)

            '1. nfs上传文件
            If Not Me.UploadNewDocFile(Me.repositoryId, pathname_ & StringTable.Strings2.GetString(7038) & newFilename, Me.docId _
                                    , Me.revision + 1, newFilename, newPhyurl) Then
                Return False
            End If

            Dim filesize As Long = 0, sGSize As Long = 0, sMSize As Long = 0
            ' The three sizes are assigned only when getFileSpace succeeds. Otherwise the row
            ' keeps the previous sizes. Each value goes through CInt, so a value beyond Integer
            ' range throws.
            If PubFunc.getFileSpace(pathname_ & StringTable.Strings2.GetString(7044) & newFilename, filesize, sGSize, sMSize) Then
                Me.sizeG = CInt(filesize) : Me.sizeM = CInt(sGSize) : Me.sizeKB = CInt(sMSize)
            End If
            ' When the file is handed back, the local copy is made read-only. Any exception here
            ' is swallowed so that the check-in continues.
            If Not keepCheckedOut Then
                Try
                    Dim iff As New FileInfo(pathname_ & StringTable.Strings2.GetString(7050) & newFilename)
                    If iff.Exists Then iff.IsReadOnly = True
                Catch ex As Exception

                End Try
            End If

            '写数据库
            If Not Me.UpdateCheckIn(m_oDba, newPhyurl, keepCheckedOut, "", "") Then Return False

            '关联rc
            If Not String.IsNullOrEmpty(rcId) Then
                ' Same rc linking as Add. With EveryRevisionHasOneRc, AddRc stores m_Revision + 1,
                ' which is the revision this check-in creates.
                If Not Me.AddRc(m_oDba, rcId, rtId, docMatch) Then Return False
            End If

            ' After this commit, the row points to newPhyurl. The in-memory updates and the
            ' deletion of the old stored file below rely on it.
            If Not m_oDba.CommitTrans Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            ' Only a handed-back document has its in-memory owner cleared, matching the columns
            ' UpdateCheckIn cleared.
            If Not keepCheckedOut Then
                Me.ChgCheckOut(True)
            End If

            ' Raises the in-memory revision by one and switches m_Phyurl to the new storage path.
            ' Example: revision 3 becomes 4 and version becomes "4".
            Me.ChgDocFile(newPhyurl, "", "")

            ' The result is not tested. A failed delete leaves the old stored file in place, while
            ' the check-in still succeeds.
            Me.DeleteStoredFile(Me.repositoryId, dllFileFullName)
            Me.AddLogCheckIn(desc)
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20408, ex.Message, "")
        End Try

        Return False
    End Function

    '备份当前版本的文件，并记录到dm_file
    Friend Function ValidateLocalFile(ByVal targetDba As CoDBCommonLib.IDBAccessor) As Boolean
        ' Despite its name, this copies the current stored file to a backup path and records it
        ' with AddDmFile. A backup failure is tolerated only when m_err holds error number -1, and
        ' the dm_file row is then still added.
        Dim newphyurl As String = ""
        If Not Me.BackupDocFile(m_DocId, m_Revision, m_FilenameUser, m_Phyurl, newphyurl) AndAlso m_err.errNumber <> -1 Then Return False

        If Not Me.AddDmFile(targetDba, newphyurl) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Reads the row for docId and applies one of three mode checks. errMsg is ByVal and only
    ''' replaces the default message. checkOutByName is ByRef and returns the recorded owner's name,
    ''' which Rename and Delete use in their own messages.
    ''' </summary>
    Public Function CanCheckOutOrCancel(ByVal docId As Integer, Optional ByVal cancelCheckOut As Boolean = False, Optional ByVal isCheckIn As Boolean = False, Optional ByVal errMsg As String = "", Optional ByRef checkOutByName As String = "") As Boolean
        '检出，未检出
        '借出（lock）,借出者不能检出
        Try
            m_err.Reset()

            Dim parms As cESParams = New cESParamsClass
            parms.SetInt(0, StringTable.Strings2.GetString(7056), docId, False, "")
            ' The selected columns and separator come from the string table. The where clause
            ' binds docId only.
            Dim rs As IESRecordset = m_oDba.SelectTable(StringTable.Strings2.GetString(7072), Join(New String() {StringTable.Strings2.GetString(7092), StringTable.Strings2.GetString(7106), StringTable.Strings2.GetString(7138), StringTable.Strings2.GetString(7174)}, StringTable.Strings2.GetString(7194)), parms, "", "", "")
            If Not m_err.CheckExecIsOk(m_oDba) Then Return False
            '没有记录
            If rs.eof Then
                m_err.SetError(20401, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7200)), docId), "")
                Return False
            End If

            '赋值 ,state, checkout by_id,by_name
            Me.m_Revision = rs.fieldsInt(StringTable.Strings2.GetString(7214), 0)
            ' Overwrites revision, state and checkout owner on the object with the database
            ' values. Callers act on the current row even if the object was loaded earlier.
            Me.m_State = rs.fieldsInt(StringTable.Strings2.GetString(7234), 0)
            Me.m_CheckoutById = rs.fieldsInt(StringTable.Strings2.GetString(7248), 0)
            Me.m_CheckoutByName = rs.fieldsText(StringTable.Strings2.GetString(7280), "")
            checkOutByName = Me.m_CheckoutByName

            ' Cancel mode succeeds only when the tested column equals 1. Otherwise it raises error
            ' 20418, naming the document.
            If cancelCheckOut Then
                '签出者才能，取消借出
                'lock 检出者是，（本用户）可以，取消检出
                'lock 检出者是，（其他用户）不可以，取消检出
                'unlock 未检出，不存在借出者
                If rs.fieldsInt(StringTable.Strings2.GetString(7316), 0) = 1 Then
                    '不考虑检出者是不是自己的情况
                Else
                    If String.IsNullOrEmpty(errMsg) Then errMsg = m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7330)), Me.docName)
                    '取消借出时，需要的状态不是借出状态
                    m_err.SetError(20418, errMsg, "")
                    Return False
                End If
            ElseIf isCheckIn Then
                '检入时，文档必需是借出状态才可以做检入
                '通过界面检入时必需是自己的，需要检入的文档才可以检入
                If rs.fieldsInt(StringTable.Strings2.GetString(7344), 0) <> 1 Then
                    ' Check-in mode tests in order: the column must equal 1 (error 20418), the
                    ' owner must be the current user (error 20419, naming the owner), and the
                    ' tokens must match (error 20422).
                    If String.IsNullOrEmpty(errMsg) Then errMsg = m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7358)), Me.docName)
                    '检入的时候需要状态不是借出状态
                    m_err.SetError(20418, errMsg, "")
                    Return False
                ElseIf rs.fieldsInt(StringTable.Strings2.GetString(7372), 0) <> m_oConnState.userId Then
                    If String.IsNullOrEmpty(errMsg) Then errMsg = m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7404)), checkOutByName)
                    '检入的时候签出的人员必需是自己
                    m_err.SetError(20419, errMsg, "")
                    Return False
                ElseIf (Me.CheckOut_kk = Me.LocalCheckOut_kk) Then
                Else
                    ' The tokens compared are the one on the object and the one loaded from the
                    ' local record, not a value from this query. A local copy downloaded under an
                    ' earlier checkout therefore fails here.
                    If String.IsNullOrEmpty(errMsg) Then errMsg = m_err.GetErrMsg(ResourceExternal.GetLangString(ResourceExternal.GetResString(StringTable.Strings2.GetString(7418)), ResourceExternal.GetResString(StringTable.Strings2.GetString(7432))), Me.docName)
                    '检入的时候文档必需检出时的版本
                    m_err.SetError(20422, errMsg, "")
                    Return False
                End If
            Else
                '未检出的不能检出
                If rs.fieldsInt(StringTable.Strings2.GetString(7486), 0) = 1 Then
                    '检出
                    If String.IsNullOrEmpty(errMsg) Then errMsg = m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7500)), checkOutByName)
                    '检出的时候需要状态是下载状态
                    m_err.SetError(20417, errMsg, "")
                    ' Default mode, used by CheckOut, Rename and Delete, refuses a document whose
                    ' tested column equals 1 and returns error 20417 with the owner's name.
                    Return False
                End If
            End If

            Return True

        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20409, ex.Message, "")
        End Try
        Return False
    End Function
    '检入时的检查能否做检入
    Public Function CanCheckIn(Optional ByVal localPath As String = "") As Boolean
        '检出，未检出
        '借出（lock）,借出者不能检出
        If Me.State <> CESENUM_DMDOC_STATE.kDmDocStateCheckedout Then
            ' Unlike CanCheckOutOrCancel, this works only from fields already on the object, so it
            ' must follow GetOne or SetPropFromRs. It also requires a local path after reloading
            ' local info.
            m_err.SetError(20418, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7514)), Me.docName), "")
            Return False
        End If

        If Me.CheckoutById <> m_oConnState.userId Then
            m_err.SetError(20419, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7528)), Me.checkoutByName), "")
            Return False
        End If

        ' Loads the local path, CRC, token and local revision for the current user. An empty local
        ' path means this user has no local copy of this revision.
        If Not Me.RefreshLocalInfo Then Return False
        If String.IsNullOrEmpty(m_LocalPath) Then
            m_err.SetError(20418, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7542)), Me.docName), "")
            Return False
        End If

        Return True
    End Function
    '得到本地信息
    Friend Function RefreshLocalInfo() As Boolean
        ' The lookup is keyed by document id, current revision and current user id. A copy
        ' downloaded at another revision is not found once m_Revision has changed.
        If Not Me.GetDocLocal.LoadRecord(m_DocId, m_Revision, m_oConnState.userId, m_LocalPath, m_LocalCRC, m_LocalCheckOut_kk, m_LocalRevision) Then

            m_err.CheckExecIsOk(Me.GetDocLocal)
            Return False
        End If
        Return True
    End Function
    '得到本地信息
    Public Function getInfoLocal(ByVal filePath As String) As Boolean
        ' Looks up the local record by file path, with m_DocId as the id argument, so a file on
        ' disk can be mapped back to its document.
        If Not Me.GetDocLocal.FindIdByName(filePath, m_DocId) Then
            m_err.CheckExecIsOk(Me.GetDocLocal)
            Return False
        End If
        Return True
    End Function

    '* [Purpose:] 重命名,仅修改文件名展示外观,
    '* [Pre-conditions:] 只要没有文件被从文档列表中选中,不论从任何机器重命名,都可以.
    Public Function Rename(ByVal newDocName As String, ByVal newFileName As String) As Boolean
        ' succ starts True and is set to False only after the commit. The Finally block uses it to
        ' remove a copied stored file whenever the rename fails before that point.
        Dim newphyurl As String = "", succ As Boolean = True
        Try
            m_err.Reset()

            If String.IsNullOrEmpty(newDocName) Then
                m_err.SetError(20414, ResourceExternal.GetResString(StringTable.Strings2.GetString(7556)), "")
                Return False
            End If

            If String.IsNullOrEmpty(newFileName) Then
                m_err.SetError(20415, ResourceExternal.GetResString(StringTable.Strings2.GetString(7570)), "")
                Return False
            End If

            ' Error 20416 is raised when neither name changes. Empty names are rejected earlier
            ' with errors 20414 and 20415.
            If newDocName = m_DocName AndAlso newFileName = m_FilenameUser Then
                m_err.SetError(20416, ResourceExternal.GetResString(StringTable.Strings2.GetString(7584)), "")
                Return False
            End If

            Dim msg As String = ""
            ' msg is passed as the ByRef owner-name argument, not as errMsg. Error 20417 therefore
            ' names the user who holds the checkout.
            If Not Me.CanCheckOutOrCancel(m_DocId, False, False, "", msg) Then
                m_err.SetError(20417, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7598)), msg), "")
                Return False
            End If

            '备份数据
            If Not Me.ValidateLocalFile(m_oDba) Then Return False

            ' Kept so the previous stored file can be deleted once the new path is committed.
            Dim oldPhyurl As String = m_Phyurl
            'nfs会maxversion+1后copy
            If newFileName <> m_FilenameUser Then
                ' A new stored file is made only when the file name changes. It is copied under
                ' revision + 1 and the new name. A change of document name alone leaves newphyurl
                ' empty, so the phyurl column and m_Phyurl stay unchanged.
                If Not Me.CopyANewDocFile(m_RepositoryId, m_DocId, m_Revision + 1, newFileName, oldPhyurl, newphyurl) Then
                    Return False
                End If
            End If

            ' keepCheckedOut is True, so the checkout columns are left alone. Empty name arguments
            ' are skipped by UpdateCheckIn.
            If Not Me.UpdateCheckIn(m_oDba, newphyurl, True, newDocName, newFileName) Then Return False
            If Not m_oDba.CommitTrans Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If
            ' From here on, the database points at the new file, so the Finally block must not
            ' delete it.
            succ = False
            ' Logged before ChgDocFile, so the entry shows the old names and old version next to
            ' the new ones.
            Me.AddLogRename(newDocName, newFileName, "")

            ' Matches the copy condition above. The old stored file is deleted only when a new one
            ' replaced it.
            If newFileName <> m_FilenameUser Then
                Me.DeleteStoredFile(m_RepositoryId, oldPhyurl)
            End If
            Me.ChgDocFile(newphyurl, newDocName, newFileName)

            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20413, ex.Message, "")
        Finally
            ' Runs on every exit, including the early Return False paths. Example: if the copy
            ' succeeds but the commit fails, succ is still True and newphyurl is set, so the
            ' copied file is removed.
            If succ AndAlso Not String.IsNullOrEmpty(newphyurl) Then Me.DeleteStoredFile(m_RepositoryId, newphyurl)
        End Try
        Return False
    End Function

    '* [Purpose:] 删除数据库中的文档,删除nfs上的文档
    '* [Pre-conditions:] 文档未被其他用户借出、签出
    '* [Advice:] 
    '*   一定要通过界面判断本用户都是删除自己检出的文件，否则其他的用户可以删除已经借出的文档，这样留下一个垃圾文件
    '*   而livelink就是这么设计的，可因为借出文档的信息显示在cms文件浏览窗口，如果其他用户（没有借出、检出的）删除被借
    '*   出的文档，cax在文件浏览时就不会认为有这个文档。livelink是在资源管理中显示借出文档，所以人家可以留下垃圾（都是
    '*   借出者导致的），有些文档显示的时候不是cms左边的树显示，不占用空间，不至于跟使用者撕破脸。
    '*   真正放置不放心时用caxdocid删除。
    '* [Requirement Link:] R005_3.2_16: 删除文档。
    Public Function Delete() As Boolean
        ' A document that is checked out cannot be deleted. The current file is backed up and
        ' recorded in dm_file, and the row is removed in the same commit. The stored file is
        ' deleted only after that commit.
        Try
            m_err.Reset()

            '1. 只有检入不再签出的文档才能删除
            Dim msg As String = ""
            ' The refusal is reported with error number -1 and the owner's name in the message.
            If Not CanCheckOutOrCancel(m_DocId, False, False, "", msg) Then
                m_err.SetError(-1, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(7612)), msg), "")
                Return False
            End If

            ' A backup failure is tolerated only when m_err holds -1, as in ValidateLocalFile.
            Dim newphyurl As String = ""
            '备份文件
            If Not BackupDocFile(m_DocId, m_Revision, m_FilenameUser, m_Phyurl, newphyurl) AndAlso m_err.errNumber <> -1 Then
                Return False
            End If

            ' The dm_file row points to the backup copy, so the content survives after the stored
            ' file is deleted below.
            If Not Me.AddDmFile(m_oDba, newphyurl) Then Return False

            '-------除了dm_doc，日志表不用删除，其他的dmdoc_rc,dm_rc，都要调用realease接口来删除文档。

            If Not Me.DeleteDmDoc(m_oDba) Then Return False

            ' The backup record and the row deletion are committed together.
            If Not m_oDba.CommitTrans Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            Me.AddLogDelete("")
            ' Deleted only after the commit and logging. The result is ignored.
            Me.DeleteStoredFile(m_RepositoryId, m_Phyurl)
            Return True

        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20411, ex.Message, "")
        End Try

        Return False
    End Function

#End Region

    '把依赖保存到数据库
    Public Function addDependDoc(ByVal dependOnDocs As String) As Boolean
        '赋值给实例属性
        If Not String.IsNullOrEmpty(dependOnDocs) Then
            m_DependOnDocs = dependOnDocs
        End If

        ' With no ids given and none stored, nothing is written and the method reports success.
        If String.IsNullOrEmpty(m_DependOnDocs) Then Return True

        Dim idx As Integer = -1
        Dim parms As cESParams = New cESParamsClass

        ' There is no Try block here. A non-numeric piece makes CInt throw to the caller instead
        ' of setting m_err.
        Dim s() As String = Split(m_DependOnDocs, StringTable.Strings2.GetString(7626))

        For i As Integer = 0 To s.Length - 1
            idx = -1
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7632), m_DocId, False, "")
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7648), CInt(s(i)), False, "")
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7678), 1, False, "")
        Next

        ' Unlike InsertDependDocs, this method commits by itself.
        If Not m_oDba.InsertTable(StringTable.Strings2.GetString(7698), parms, "", "") Then
            m_err.CheckExecIsOk(m_oDba)
            Return False
        End If

        If Not m_oDba.CommitTrans Then
            m_err.CheckExecIsOk(m_oDba)
            Return False
        End If

        Return True

    End Function

    '* [Purpose:] 改变所属文件夹
    '* [Effect:] 修改此对象属性
    Public Function ChangeFolder(ByVal FolderId As Integer) As Boolean
        ' Updates the folder column for this document and commits, then reloads the object and
        ' logs. Any exception is reported as error 20411.
        Try

            Dim cESParams As cESParams = New cESParamsClass
            cESParams.SetInt(0, StringTable.Strings2.GetString(7728), FolderId, False, "")
            Dim cESParams2 As cESParams = New cESParamsClass
            cESParams2.SetInt(0, StringTable.Strings2.GetString(7750), m_DocId, False, "")

            If Not (m_oDba.UpdateTable(StringTable.Strings2.GetString(7766), cESParams, cESParams2, "", "")) Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            If Not m_oDba.CommitTrans Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            ' Reloads so that folderName and the related names match the new folder, because the
            ' log detail below reads folderName. The reload's result is ignored.
            Me.GetOne(m_DocId, False)

            Me.AddLogChangeFolder(0)

            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20411, ex.Message, "")
        End Try
        Return False
    End Function


    '* [Purpose:] 取本地文档信息对象,第一次调用时创建
    Private Function GetDocLocal() As DmDocLocal
        ' Created once and reused, so local-record calls on this object share one DmDocLocal.
        If m_local_docLocal Is Nothing Then
            m_local_docLocal = New DmDocLocal()
        End If
        Return m_local_docLocal
    End Function

    '初始化新文档的id、版本及创建者
    Private Function AddInitDmdoc() As Boolean
        ' An existing non-zero id is kept. Only a new document draws an id from the system id
        ' sequence, with errors read from DBPub.err.
        If m_DocId = 0 Then
            m_DocId = Me.DBPub.GetSysId(m_oDba, CESENUM_SYSID.kSysIdDmDocId, 1)
            If Not m_err.CheckExecIsOk(Me.DBPub.err) Then Return False
        End If

        '第一版
        m_Revision = 1
        m_CreatorId = m_oConnState.userId
        m_CreatorName = m_oConnState.userName
        m_CreateTime = Now
        Me.SetLastOperator()
        ' A new document always starts as revision 1 with version text "1". Creator and
        ' last-operator times in memory use the client clock.
        m_Version = m_Revision.ToString()

        Return True
    End Function
    '* [Purpose:] 添加一个dm_doc
    Private Function AddDmDoc() As Boolean
        ' Inserts the full row with 24 bound values. The checkout columns are written as 0, empty
        ' text and 1900-01-01, so every new document starts with no checkout owner.
        Dim parms As cESParams = New cESParamsClass, idx As Integer = -1

        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7786), m_DocId, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7802), m_Revision, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7822), m_RepositoryId, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7852), m_FolderId, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(7874), m_DocName, False, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(7894), m_FilenameUser, False, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(7924), m_Phyurl, False, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(7940), m_Version, False, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7958), m_CaxDocType, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(7982), m_LastOperatorId, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8008), m_LastOperatorName, False, False, "")
        ' The operate and create times are bound as DBPub.SqlFuncDateTime for the accessor's DBMS
        ' type, not as the in-memory times.
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8038), Me.DBPub.SqlFuncDateTime(m_oDba.DBMSType), True, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8066), m_SizeG, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8082), m_SizeM, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8098), m_SizeKB, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8114), m_Crc, False, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8124), m_State, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8138), m_Ext, False, False, "")
        ' These three bind the empty checkout values, whatever the object's checkout fields hold.
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8148), 0, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8180), "", False, False, "")
        idx += 1 : Call parms.SetDate(idx, StringTable.Strings2.GetString(8216), #1/1/1900#, True, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8246), m_CreatorId, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8270), m_CreatorName, False, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8298), Me.DBPub.SqlFuncDateTime(m_oDba.DBMSType), True, False, "")
        If Not m_oDba.InsertTable(StringTable.Strings2.GetString(8324), parms, "", "") Then
            m_err.CheckExecIsOk(m_oDba)
            Return False
        End If

        Return True
    End Function

    '* [Discription:] 上传一个文件到nfs
    Private Function UploadNewDocFile(ByVal repositoryId As Integer _
            , ByVal localFolder As String _
            , ByVal docId As Integer _
            , ByVal version As Integer _
            , ByVal filename As String _
            , ByRef phyurl As String _
            ) As Boolean
        ' Despite its name, localFolder receives the local file's full path from both callers.
        ' phyurl is returned ByRef with the generated storage path.
        If Not Me.CreateNewFileNameMacro(docId, version, filename, phyurl, False) Then Return False

        '提交NFS
        If Not NfsWrapper.Instance.UploadFile(repositoryId, localFolder, phyurl) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If

        Return True
    End Function

    '拷贝新的文档到nfs
    Private Function CopyANewDocFile(ByVal repositoryId As Integer _
            , ByVal srcDocId As Integer _
            , ByVal srcVersion As Integer _
            , ByVal destFilename As String _
            , ByVal srcPhyurl As String _
            , ByRef destPhyurl As String _
            ) As Boolean
        ' The destination name uses the given id and version with destFilename. Rename passes
        ' revision + 1, so the copy is named for the next revision.
        If Not Me.CreateNewFileNameMacro(srcDocId, srcVersion, destFilename, destPhyurl, False) Then Return False

        If Not NfsWrapper.Instance.CopyFileTo(repositoryId, srcPhyurl, destPhyurl) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If
        Return True
    End Function

#Region "删除nfs文件"
    ''' <summary>
    ''' Returns False with the wrapper's error copied to m_err. The callers in this class do not
    ''' test the result.
    ''' </summary>
    Friend Function DeleteStoredFile(ByVal repositoryId As Integer, ByVal phyurl As String) As Boolean
        If Not NfsWrapper.Instance.DeleteFile(repositoryId, phyurl) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If

        Return True
    End Function
#End Region

    Private Function CreateNewFileNameMacro(ByVal docId As Integer _
            , ByVal version As Integer _
            , ByVal filename As String _
            , ByRef phyurl As String _
            , Optional ByVal isConfirmFile As Boolean = False) As Boolean
        ' Uses the database server's time, not the client clock, so names created from different
        ' machines share one date basis.
        Dim sysDate As Date
        If Not Me.DBPub.GetSysTime(m_oDba, sysDate) Then
            m_err.CheckExecIsOk(Me.DBPub)
            Return False
        End If
        ' Backups pass True and get a different table-given prefix from regular uploads and
        ' copies.
        If isConfirmFile Then
            phyurl = StringTable.Strings2.GetString(8344)
        Else
            phyurl = StringTable.Strings2.GetString(8366)
        End If

        ' The name is prefix, year, separator, two formatted date parts and then MacroFileName.
        ' For example, docId 42, version 3 and file a.prt give the year and date parts followed by
        ' 42, a separator, 3, a separator and the file name.
        phyurl &= sysDate.Year.ToString & StringTable.Strings2.GetString(8384) & Format(sysDate.Month, StringTable.Strings2.GetString(8390)) & StringTable.Strings2.GetString(8398) & Format(sysDate.Day, StringTable.Strings2.GetString(8404)) & StringTable.Strings2.GetString(8412) & Me.MacroFileName(docId, version, filename)

        Return True
    End Function
    ''' <summary>
    ''' IIf evaluates both branches, so ProFileNameNoVer runs on every call. Its result is used only
    ''' when caxDocType is 2.
    ''' </summary>
    Private Function MacroFileName(ByVal docId As Integer, ByVal version As Integer, ByVal filename As String) As String
        'doc_id_版本号_文件名
        Return docId.ToString & StringTable.Strings2.GetString(8422) & version.ToString & StringTable.Strings2.GetString(8428) & CStr(IIf(Me.caxDocType = 2, PubFunc.ProFileNameNoVer(filename), filename))
    End Function

    ''' <summary>
    ''' The last argument receives the document's phyurl from DownLoad, so it names the stored
    ''' source rather than a local file.
    ''' </summary>
    Private Function DownLoadDocFile(ByVal repositoryId As Integer _
                                        , ByVal filetoSave As String _
                                        , ByVal newfilename As String _
                                        , ByVal OldFileName As String) As Boolean
        If Not NfsWrapper.Instance.DownFile(repositoryId, filetoSave, newfilename, OldFileName) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If

        Return True
    End Function

    '* [Purpose:] 从NFS下载文件
    Public Function DownloadFile(ByVal docId As Integer _
                        , ByVal revision As Integer _
                        , ByVal localFolder As String _
                        ) As Boolean
        ' Downloads a given document id and revision looked up from a table, without touching
        ' localPath or the local record. A missing row gives error 20401.
        Try

            Dim parms As cESParams = New cESParamsClass
            parms.SetInt(0, StringTable.Strings2.GetString(8434), docId, False, "")
            parms.SetInt(1, StringTable.Strings2.GetString(8450), revision, False, "")
            Dim rs As IESRecordset = m_oDba.SelectTable(StringTable.Strings2.GetString(8470), Join(New String() {StringTable.Strings2.GetString(8502), StringTable.Strings2.GetString(8518), StringTable.Strings2.GetString(8530), StringTable.Strings2.GetString(8570), StringTable.Strings2.GetString(8600)}, StringTable.Strings2.GetString(8616)), parms, "", "", "")
            If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then Return False

            If rs.eof Then
                m_err.SetError(20401, m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(8622)), docId), "")
                Return False
            End If

            Dim phyurl As String = rs.fieldsText(StringTable.Strings2.GetString(8644), "")
            ' CShort throws for ids beyond Short range, and the generic handler then reports error
            ' 20406.
            Dim repositoryId As Short = CShort(rs.fieldsInt(StringTable.Strings2.GetString(8660), 0))
            Dim downloadFilename As String = rs.fieldsText(StringTable.Strings2.GetString(8672), "")
            Dim src As String = rs.fieldsText(StringTable.Strings2.GetString(8702), "") & rs.fieldsText(StringTable.Strings2.GetString(8742), "")

            ' Uses the other DownFile overload. src is the concatenation of two text columns from
            ' the row.
            If Not NfsWrapper.Instance.DownFile(phyurl, repositoryId, src, localFolder, downloadFilename) Then
                m_err.CheckExecIsOk(NfsWrapper.Instance)
                Return False
            End If
            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20406, ex.Message, "")
        End Try
        Return False
    End Function

#Region "dmdoc_depend"
    '* [Purpose:] 添加自身依赖
    Private Function InsertDependDocs(ByVal dependOnDocs As String, ByVal targetDba As CoDBCommonLib.IDBAccessor) As Boolean
        '赋值给实例属性
        If Not String.IsNullOrEmpty(dependOnDocs) Then
            m_DependOnDocs = dependOnDocs
        End If

        ' Same parsing as addDependDoc, but written through targetDba without committing. Add's
        ' CommitTrans makes these rows permanent with the document row.
        If String.IsNullOrEmpty(m_DependOnDocs) Then Return True

        Dim idx As Integer = -1
        Dim parms As cESParams = New cESParamsClass

        Dim s() As String = Split(m_DependOnDocs, StringTable.Strings2.GetString(8758))

        For i As Integer = 0 To s.Length - 1
            idx = -1
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8764), m_DocId, False, "")
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8780), CInt(s(i)), False, "")
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8810), 1, False, "")
        Next

        ' Any insert failure is read back from m_oDba. Add passes that same accessor.
        If Not targetDba.InsertTable(StringTable.Strings2.GetString(8830), parms, "", "") Then
            m_err.CheckExecIsOk(m_oDba)
            Return False
        End If

        Return True
    End Function

    '* [Purpose:] 改变文档状态
    Private Function m_UpdateCheckOutState(ByVal docId As Integer, ByVal State As CESENUM_DMDOC_STATE) As Boolean
        ' Builds the update, applies it and commits it at once, so a checkout or cancel is durable
        ' even if later steps of the caller fail.
        Dim idx As Integer
        Dim parms As cESParams = New cESParamsClass

        idx = -1

        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8860), State, False, "")
        ' For checked-out, the update records the current user, the server time from
        ' SqlFuncDateTime, the token and the computer name and IP.
        If State = CESENUM_DMDOC_STATE.kDmDocStateCheckedout Then
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(8874), m_oConnState.userId, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8906), m_oConnState.userName, False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8942), Me.DBPub.SqlFuncDateTime(m_oDba.DBMSType), True, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8972), Me.CheckOut_kk, False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(8998), Me.CheckOutComputerName, False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(9046), Me.CheckOutComputerIp, False, False, "")
        Else
            ' Any other target state clears the same six checkout columns.
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(9090), 0, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(9122), "", False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(9158), "", False, True, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(9188), "", False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(9214), "", False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(9262), "", False, False, "")
        End If

        ' The update is limited to docId plus a state condition whose comparison operator comes
        ' from the string table, so a row that fails that condition is not changed.
        Dim wParms As cESParams = New cESParamsClass
        idx = -1
        idx += 1 : Call wParms.SetInt(idx, StringTable.Strings2.GetString(9306), docId, False, "")
        idx += 1 : Call wParms.SetInt(idx, StringTable.Strings2.GetString(9322), State, False, StringTable.Strings2.GetString(9336))

        If Not m_oDba.UpdateTable(StringTable.Strings2.GetString(9344), parms, wParms, "", "") Then
            m_err.CheckExecIsOk(m_oDba)
            Return False
        End If

        ' Commits the accessor's pending work, which includes anything the caller wrote earlier
        ' through m_oDba.
        If Not m_oDba.CommitTrans Then
            m_err.CheckExecIsOk(m_oDba)
            Return False
        End If

        Return True
    End Function

    '* [Purpose:] 添加dm_file记录,保存备份文件的位置
    Private Function AddDmFile(ByVal targetDba As CoDBCommonLib.IDBAccessor _
                                    , ByVal phyurlNew As String) As Boolean
        ' The file id is allocated from the system sequence only when none is held yet.
        If m_FileId = 0 Then
            m_FileId = Me.DBPub.GetSysId(m_oDba, CESENUM_SYSID.kSysIdDmFileId, 1)
            If Not m_err.CheckExecIsOk(Me.DBPub.err) Then Return False
        End If

        Dim idx As Integer
        Dim parms As cESParams
        Dim sSql As String = ""

        sSql = StringTable.Strings2.GetString(9364)
        sSql &= StringTable.Strings2.GetString(9424)
        sSql &= Join(New String() {StringTable.Strings2.GetString(9432), StringTable.Strings2.GetString(9450), StringTable.Strings2.GetString(9466), StringTable.Strings2.GetString(9486), StringTable.Strings2.GetString(9516), StringTable.Strings2.GetString(9538), StringTable.Strings2.GetString(9558), StringTable.Strings2.GetString(9588), StringTable.Strings2.GetString(9604), StringTable.Strings2.GetString(9622), StringTable.Strings2.GetString(9646), StringTable.Strings2.GetString(9672), StringTable.Strings2.GetString(9702), StringTable.Strings2.GetString(9728), StringTable.Strings2.GetString(9744), StringTable.Strings2.GetString(9760), StringTable.Strings2.GetString(9776), StringTable.Strings2.GetString(9786), StringTable.Strings2.GetString(9808), StringTable.Strings2.GetString(9842), StringTable.Strings2.GetString(9882), StringTable.Strings2.GetString(9898)}, StringTable.Strings2.GetString(9910))
        sSql &= StringTable.Strings2.GetString(9916)
        sSql &= StringTable.Strings2.GetString(9924)
        ' The file id is placed into the SQL text with CStr. The backup path, user id, user name
        ' and document id are bound as the four parameters below.
        sSql &= Join(New String() {CStr(m_FileId), StringTable.Strings2.GetString(9946), StringTable.Strings2.GetString(9962), StringTable.Strings2.GetString(9982), StringTable.Strings2.GetString(10012), StringTable.Strings2.GetString(10034), StringTable.Strings2.GetString(10054), StringTable.Strings2.GetString(10084), StringTable.Strings2.GetString(10090), StringTable.Strings2.GetString(10108), StringTable.Strings2.GetString(10132), StringTable.Strings2.GetString(10138), Me.DBPub.SqlFuncDateTime(targetDba.DBMSType), StringTable.Strings2.GetString(10144), StringTable.Strings2.GetString(10160), StringTable.Strings2.GetString(10176), StringTable.Strings2.GetString(10192), StringTable.Strings2.GetString(10202), StringTable.Strings2.GetString(10224), StringTable.Strings2.GetString(10258), StringTable.Strings2.GetString(10298), StringTable.Strings2.GetString(10314)}, StringTable.Strings2.GetString(10326))
        sSql &= StringTable.Strings2.GetString(10332)
        sSql &= StringTable.Strings2.GetString(10368)

        parms = New cESParamsClass
        idx = -1

        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10402), phyurlNew, False, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10418), m_oConnState.userId, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10444), m_oConnState.userName, False, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10474), m_DocId, False, "")

        ' Success is judged only through CheckExecIsOk on targetDba, because the ExecSql result is
        ' not read. Nothing is committed here.
        targetDba.ExecSql(sSql, parms, "", False, 1)
        If Not m_err.CheckExecIsOk(targetDba) Then Return False

        Return True
    End Function

    Private Sub SetLastOperator()
        ' The in-memory operate time uses the client clock, while the stored time comes from
        ' SqlFuncDateTime.
        m_LastOperatorId = m_oConnState.userId
        m_LastOperatorName = m_oConnState.userName
        m_LastOperateTime = Now()
    End Sub

    '修改Dm_doc表
    Private Function UpdateCheckIn(ByVal targetDba As CoDBCommonLib.IDBAccessor, ByVal phyurl As String, Optional ByVal keepCheckedOut As Boolean = True, _
                                 Optional ByVal newName As String = "", Optional ByVal newFilename_user As String = "") As Boolean
        ' Writes only the columns needed for the call. idx grows with each optional value, so
        ' parameter positions shift when phyurl, checkout clearing or new names are left out.
        ' Nothing is committed here; callers commit.
        Me.SetLastOperator()

        Dim idx As Integer
        Dim parms As cESParams = New cESParamsClass
        idx = -1
        ' These two columns are given table-supplied values with the True flag, passed in the same
        ' form as the SqlFuncDateTime values.
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10490), StringTable.Strings2.GetString(10510), True, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10534), StringTable.Strings2.GetString(10552), True, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10576), m_CaxDocType, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10600), m_SizeG, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10616), m_SizeM, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10632), m_SizeKB, False, "")
        ' An empty phyurl leaves the stored file path unchanged. Rename relies on this when only
        ' the document name changes.
        If Not String.IsNullOrEmpty(phyurl) Then idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10648), phyurl, False, False, "")
        idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10664), m_LastOperatorId, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10690), m_LastOperatorName, False, False, "")
        idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10720), Me.DBPub.SqlFuncDateTime(targetDba.DBMSType), True, False, "")
        ' Handing the document back clears seven checkout columns, including the token and
        ' computer fields.
        If Not keepCheckedOut Then
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10748), 0, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10780), "", False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10816), "", False, True, "")
            idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(10846), 0, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10860), "", False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10886), "", False, False, "")
            idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10934), "", False, False, "")
        End If
        ' Empty names are skipped, so check-in, which passes "", never renames.
        If Not String.IsNullOrEmpty(newName) Then idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10978), newName, False, False, "")
        If Not String.IsNullOrEmpty(newFilename_user) Then idx += 1 : Call parms.SetText(idx, StringTable.Strings2.GetString(10998), newFilename_user, False, False, "")

        Dim wParms As cESParams = New cESParamsClass
        wParms.SetInt(0, StringTable.Strings2.GetString(11028), m_DocId, False, "")

        ' Errors are read from targetDba. Nothing is committed here.
        If Not (targetDba.UpdateTable(StringTable.Strings2.GetString(11044), parms, wParms, "", "")) Then
            Me.m_err.CheckExecIsOk(targetDba)
            Return False
        End If

        Return True
    End Function


    '添加产品关联
    Private Function AddRc(ByVal targetDba As CoDBCommonLib.IDBAccessor, ByVal rcId As String, ByVal rtId As String, ByVal docMatch As CesEnum_DocMatch) As Boolean
        ' With EveryDocHasOneRc, existing rows for this document and rtId are deleted first (a
        ' flag value of 1 is bound with them), so one link remains. Any other docMatch value only
        ' inserts.
        Dim idx As Integer = -1

        If docMatch = CesEnum_DocMatch.EveryDocHasOneRc Then
            '找到关联的所有版本号，所以把原来版本号的记录先删了
            Dim parms1 As cESParams = New cESParamsClass
            With parms1
                idx += 1 : Call .SetInt(idx, StringTable.Strings2.GetString(11330), 1, False, "") 'i.isDelete标记删除
                idx += 1 : Call .SetInt(idx, StringTable.Strings2.GetString(11348), m_DocId, False, "")
                idx += 1 : Call .SetText(idx, StringTable.Strings2.GetString(11364), rtId, False, False, "")
            End With

            If Not targetDba.DeleteTable(StringTable.Strings2.GetString(11378), parms1, "", "") Then
                m_err.CheckExecIsOk(targetDba, Me.ToString)
                Return False
            End If
        End If

        idx = -1

        Dim parms As cESParams = New cESParamsClass
        With parms
            idx += 1 : Call .SetText(idx, StringTable.Strings2.GetString(11404), rcId, False, False, "")
            idx += 1 : Call .SetInt(idx, StringTable.Strings2.GetString(11418), m_DocId, False, "")
            idx += 1 : Call .SetInt(idx, StringTable.Strings2.GetString(11434), 1, False, "") '1, notUpdated未更新
            idx += 1 : Call .SetText(idx, StringTable.Strings2.GetString(11452), rtId, False, False, "")
            Dim revOfDmdoc As Integer = 0
            ' CheckIn calls this before ChgDocFile raises m_Revision. For example, checking in
            ' while at revision 3 stores 4, the revision being created. Otherwise 0 is stored.
            If docMatch = CesEnum_DocMatch.EveryRevisionHasOneRc Then   '如果是每个revision都需要关联rc，则更新dmdoc_rc的revision
                revOfDmdoc = m_Revision + 1
            End If
            idx += 1 : Call .SetInt(idx, StringTable.Strings2.GetString(11466), revOfDmdoc, False, "")
        End With

        If Not targetDba.InsertTable(StringTable.Strings2.GetString(11486), parms, "", "") Then
            m_err.CheckExecIsOk(targetDba, Me.ToString)
            Return False
        End If

        Return True
    End Function

    '*删除数据库中的文档
    Private Function DeleteDmDoc(ByVal targetDba As CoDBCommonLib.IDBAccessor) As Boolean

        ' Deletes only the row matching this document id, through the caller's accessor. The
        ' caller commits.
        Dim parms As cESParams = New cESParamsClass

        parms.SetInt(0, StringTable.Strings2.GetString(11512), m_DocId, False, "")

        If Not targetDba.DeleteTable(StringTable.Strings2.GetString(11528), parms, "", "") Then
            m_err.CheckExecIsOk(targetDba)
            Return False

        End If
        Return True

    End Function

    '** 复制当前文件为备份文件
    Private Function BackupDocFile(ByVal docId As Integer, ByVal version As Integer, ByVal filename As String, ByVal srcPhyurl As String, ByRef destPhyurl As String) As Boolean
        ' The backup path uses the confirm-file prefix and the current revision, so it never
        ' matches the revision + 1 names used for new uploads.
        If Not CreateNewFileNameMacro(docId, version, filename, destPhyurl, True) Then Return False
        If Not NfsWrapper.Instance.CopyFileTo(Me.repositoryId, srcPhyurl, destPhyurl) Then
            m_err.CheckExecIsOk(NfsWrapper.Instance)
            Return False
        End If
        Return True
    End Function

    Private Sub ChgCheckOut(Optional ByVal cancel As Boolean = False)
        ' Only updates memory, after the database change has been made. Cancelling sets the time
        ' to now rather than back to the 1900 default.
        If Not cancel Then
            m_CheckoutById = m_oConnState.userId
            m_CheckoutByName = m_oConnState.userName
            m_CheckoutTime = Now
            m_State = CESENUM_DMDOC_STATE.kDmDocStateCheckedout
        Else
            m_CheckoutById = 0
            m_CheckoutByName = ""
            m_CheckoutTime = Now
            m_State = CESENUM_DMDOC_STATE.kDmDocStateReadonly
        End If
    End Sub
    '检入后
    Private Sub ChgDocFile(ByVal phyurl As String, Optional ByVal docName As String = "", Optional ByVal filename_user As String = "")
        ' Called only after a commit, so the in-memory revision matches the row that was written.
        m_Revision += 1
        m_Version = m_Revision.ToString()
        If Not String.IsNullOrEmpty(phyurl) Then m_Phyurl = phyurl
        If Not String.IsNullOrEmpty(docName) Then m_DocName = docName
        If Not String.IsNullOrEmpty(filename_user) Then m_FilenameUser = filename_user
    End Sub

    '* [Pre-conditions:] 已成功添加文档
    Private Sub AddLog(Optional ByVal plysPK As String = "")
        ' Each log method passes object type 3 and its own operation code: 1 here for add, 2
        ' rename, 4 check-out, 6 check-in, 5 cancel, 3 delete and 9 folder change.
        Dim log As New DmLog(m_oConnState, "")

        log.SaveNewLog(ResourceExternal.GetResString(StringTable.Strings2.GetString(11548)),
                       plysPK,
                       Me.docId,
                       CType(3, CESENUM_DMLOG_OBJTYPE),
                       CType(1, CESENUM_DMLOG_OPTYPE),
                       m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(11562)), Me.m_DocName, Me.m_FilenameUser, Me.m_PathName),
                       m_RepositoryId,
                       m_PathId,
                       "",
                       m_Revision)
    End Sub

    ''' <summary>
    ''' Passes both old and new names with the old version, so it must run before ChgDocFile changes
    ''' them.
    ''' </summary>
    Private Sub AddLogRename(ByVal docName As String, ByVal filename As String, Optional ByVal plysPK As String = "")
        Dim log As New DmLog(m_oConnState, "")
        log.SaveNewLog(ResourceExternal.GetResString(StringTable.Strings2.GetString(11576)),
                       plysPK,
                       Me.docId,
                       CType(3, CESENUM_DMLOG_OBJTYPE),
                       CType(2, CESENUM_DMLOG_OPTYPE),
                       m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(11590)), m_DocName, m_FilenameUser, docName, filename, m_Version, m_PathName),
                       m_RepositoryId,
                       m_PathId,
                       "",
                       m_Revision)
    End Sub

    '检出日志
    Private Sub AddLogCheckOut(Optional ByVal plysPK As String = "")
        ' Written after the checked-out state is committed. The entry carries the revision the
        ' user downloaded.
        Dim log As New DmLog(m_oConnState, "")

        log.SaveNewLog(ResourceExternal.GetResString(StringTable.Strings2.GetString(11604)),
                       plysPK,
                       Me.docId,
                       CType(3, CESENUM_DMLOG_OBJTYPE),
                       CType(4, CESENUM_DMLOG_OPTYPE),
                       m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(11618)), m_DocName, m_FilenameUser, m_Version, m_PathName),
                       m_RepositoryId,
                       m_PathId,
                       "",
                       m_Revision)
    End Sub

    '检入日志
    Private Sub AddLogCheckIn(Optional ByVal plysPK As String = "")
        ' Runs after ChgDocFile, so the version and revision logged are the newly created ones.
        Dim log As New DmLog(m_oConnState, "")

        log.SaveNewLog(ResourceExternal.GetResString(StringTable.Strings2.GetString(11632)),
                       plysPK,
                       Me.docId,
                       CType(3, CESENUM_DMLOG_OBJTYPE),
                       CType(6, CESENUM_DMLOG_OPTYPE),
                       m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(11646)), m_DocName, m_FilenameUser, m_Version, m_PathName),
                       m_RepositoryId,
                       m_PathId,
                       "",
                       m_Revision)
    End Sub


    '取消检出日志
    Private Sub AddLogCancelCheckOut(Optional ByVal plysPK As String = "")
        ' Written after the read-only state is committed and the in-memory owner is cleared.
        Dim log As New DmLog(m_oConnState, "")

        log.SaveNewLog(ResourceExternal.GetResString(StringTable.Strings2.GetString(11660)),
                       plysPK,
                       Me.docId,
                       CType(3, CESENUM_DMLOG_OBJTYPE),
                       CType(5, CESENUM_DMLOG_OPTYPE),
                       m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(11674)), m_DocName, m_FilenameUser, m_Version, m_PathName),
                       m_RepositoryId,
                       m_PathId,
                       "",
                       m_Revision)
    End Sub

    Private Sub AddLogDelete(Optional ByVal plysPK As String = "")
        ' Builds a log header with Init, adds one detail through AddDeleteDetail and saves,
        ' instead of using SaveNewLog.
        Dim log As New DmLog(m_oConnState, "")
        log.Init(ResourceExternal.GetResString(StringTable.Strings2.GetString(11688)), plysPK, "", "", 0, "", "", #1/1/1900#, "", "", 0)
        Me.AddDeleteDetail(log)
        log.Save()
    End Sub

    '删除文档日志明细
    Friend Sub AddDeleteDetail(ByVal log As DmLog)
        ' Friend, so a DmLog built elsewhere in the assembly can receive the same delete detail
        ' before it is saved.
        log.Add(New DmLogDetail( _
                                    "", 0, Me.docId, CType(3, CESENUM_DMLOG_OBJTYPE), CType(3, CESENUM_DMLOG_OPTYPE), m_err.GetErrMsg(ResourceExternal.GetResString(StringTable.Strings2.GetString(11702)), m_DocName, m_FilenameUser, m_Version, m_PathName), _
                                   Me.repositoryId, Me.m_PathId, "", Me.revision))
    End Sub

    Private Sub AddLogChangeFolder(Optional ByVal plysPK As Integer = 0)
        Dim log As New DmLog(m_oConnState, "")
        ' Same header, detail and save pattern as AddLogDelete, with a language-selected title.
        log.Init(ResourceExternal.GetLangString(StringTable.Strings2.GetString(11716), StringTable.Strings2.GetString(11730)), "", "", "", 0, "", "", #1/1/1900#, "", "", 0)
        Me.AddFolderChangeDetail(log)
        log.Save()
    End Sub

    '修改文档所属文件夹日志明细
    Friend Sub AddFolderChangeDetail(ByVal log As DmLog)
        ' Uses folderName, which ChangeFolder refreshes by reloading before this runs.
        log.Add(New DmLogDetail( _
                                    "", 0, Me.docId, CType(3, CESENUM_DMLOG_OBJTYPE), CType(9, CESENUM_DMLOG_OPTYPE), m_err.GetErrMsg(ResourceExternal.GetLangString(StringTable.Strings2.GetString(11748), StringTable.Strings2.GetString(11756)), m_DocName, Me.folderName), _
                                   Me.repositoryId, Me.m_PathId, "", Me.revision))
    End Sub

    '把查找到的依赖关系保存到树状结构中
    Public Function readDependStru(ByRef DependTree As DTreeNode, ByRef DependDBStr As String) As Boolean
        ' Each row gives a parent id in column 0, a child id in column 1 and a name in column 2.
        ' Every child is hung under the node found for its parent, starting from a root that holds
        ' this document. The id pairs are also collected into DependDBStr.
        Dim rs As IESRecordset, depThis As DTreeNode, SDepNode As DTreeNode
        Try
            m_err.Reset()
            Dim parms As cESParams = New cESParamsClass

            rs = m_oDba.ExecQuery(StringTable.Strings2.GetString(11784) & CStr(Me.m_DocId), parms, "")
            If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then Return False

            ' A tree passed in is reused and its root is overwritten with this document, while
            ' DependDBStr always starts empty.
            If DependTree Is Nothing Then DependTree = New DTreeNode
            DependTree.id = Me.docId
            DependTree.name = Me.docName
            DependDBStr = ""

            While Not rs.eof
                depThis = Nothing
                SDepNode = New DTreeNode
                SDepNode.id = rs.fieldsInt(1, 0)
                SDepNode.name = rs.fieldsText(2, Nothing)

                ' The parent must already be in the tree. If findNode leaves depThis as Nothing,
                ' the Add throws and the method reports error 20402.
                DependTree.findNode(rs.fieldsInt(0, 0), depThis)
                depThis.Children.Add(SDepNode)
                ' Example: rows (10, 11) and (11, 12) put 11 under root 10 and 12 under 11, and
                ' append the two pairs with the table-given separators.
                DependDBStr &= rs.fieldsInt(0, 0) & StringTable.Strings2.GetString(11828) & rs.fieldsInt(1, 0) & StringTable.Strings2.GetString(11834)
                rs.MoveNext()
            End While

            ' Drops the last character of the accumulated text. Empty text is left alone.
            If DependDBStr <> "" Then DependDBStr = DependDBStr.Substring(0, DependDBStr.Length - 1)

            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20402, ex.Message, "")
        End Try

        Return False
    End Function

    '修改依赖关系
    Public Function updateDepend(ByVal SDependStr As String, ByVal TDependStr As String) As Boolean
        ' Removes the dependency pairs in SDependStr, then inserts those in TDependStr, and
        ' commits all of them at once at the end.
        Try

            Dim idx As Integer
            Dim parms As cESParams

            m_err.Reset()
            Dim spDocDependStr() As String, ippos As Integer
            '删除 DependStr中的 “文档ID：依赖ID|......”多于部分文档
            If SDependStr <> "" Then
                spDocDependStr = Split(SDependStr, StringTable.Strings2.GetString(11840))

                ' The split pieces are read as alternating document id and depended id. For
                ' example, 10, 11, 11, 12 deletes the pairs (10, 11) and (11, 12). An odd count
                ' throws at ippos + 1 and is reported as error 20402.
                For ippos = 0 To UBound(spDocDependStr) Step 2
                    parms = New cESParamsClass : idx = -1
                    idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(11846), CInt(spDocDependStr(ippos)), False, "")
                    idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(11862), CInt(spDocDependStr(ippos + 1)), False, "")
                    idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(11892), 1, False, "")
                    If Not m_oDba.DeleteTable(StringTable.Strings2.GetString(11912), parms, "", "") Then
                        Me.m_err.CheckExecIsOk(m_oDba, Me.ToString)
                        Return False
                    End If
                Next
            End If

            If TDependStr <> "" Then
                '增加依赖
                spDocDependStr = Split(TDependStr, StringTable.Strings2.GetString(11942))
                ' Insertion pairs follow the same alternating layout as the deletions, and are
                ' bound with the flag value 1.
                For ippos = 0 To UBound(spDocDependStr) Step 2
                    parms = New cESParamsClass : idx = -1
                    idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(11948), CInt(spDocDependStr(ippos)), False, "")
                    idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(11964), CInt(spDocDependStr(ippos + 1)), False, "")
                    idx += 1 : Call parms.SetInt(idx, StringTable.Strings2.GetString(11994), 1, False, "")
                    If Not m_oDba.InsertTable(StringTable.Strings2.GetString(12014), parms, "", "") Then
                        Me.m_err.CheckExecIsOk(m_oDba, Me.ToString)
                        Return False
                    End If
                Next
            End If

            ' A failure in any delete or insert returns before this point, so nothing from this
            ' call is committed by it.
            If Not m_oDba.CommitTrans Then
                m_err.CheckExecIsOk(m_oDba)
                Return False
            End If

            Return True
        Catch ex As COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(20402, ex.Message, "")
        End Try

        Return False
    End Function
#End Region
End Class
End Namespace
