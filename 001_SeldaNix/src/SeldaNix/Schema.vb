Namespace SeldaNix
''' <summary>
''' Table and column names of the baseline tables (schema.sql).
''' </summary>
Friend NotInheritable Class TblName
    Public Const kDmBaseLine As String = "DM_BASELINE"
    Public Const kDmBaseLineDoc As String = "DM_BASELINE_DOC"
    Public Const kDmBaseLineDocVer As String = "DM_BASELINE_DOC_VER"
    Public Const kDmBaseLineDocVerFile As String = "DM_BASELINE_DOC_VER_FILE"
    Public Const kDmBaseDataFile As String = "DM_BASELINE_DATA_FILE"
    Public Const kDmDocVer As String = "DM_DOC_VER"
End Class

Friend NotInheritable Class FldName
    Public Const kAll As String = "*"
    Public Const kBaseLineId As String = "baseline_id"
    Public Const kRepositoryId As String = "repository_id"
    Public Const kBaseLineName As String = "baseline_name"
    Public Const kCreateTime As String = "create_time"
    Public Const kDescription As String = "description"
    Public Const kDocId As String = "doc_id"
    Public Const kVersionId As String = "version_id"
    Public Const kVersionFullId As String = "version_full_id"
    Public Const kDocName As String = "doc_name"
    Public Const kDocOuterId As String = "doc_outer_id"
    Public Const kFileId As String = "file_id"
    Public Const kFileName As String = "file_name"
End Class

Friend NotInheritable Class CESDefine
    ''' <summary>Prefix of a named parameter marker in SQL text.</summary>
    Public Const kFldParam As String = "@"
End Class

Friend NotInheritable Class ESDtable
    Public Const TABLENAME As String = TblName.kDmBaseLine
    Public Const PROP As String = FldName.kAll
End Class

Friend NotInheritable Class ESDprop
    Public Const AttrId As String = FldName.kRepositoryId
End Class

Friend NotInheritable Class TBCOLNAME
    Public Const kRepositoryId As String = "repository_id"
    Public Const kDmId As String = "folder_id"
    Public Const kUserId As String = "user_id"
    Public Const kCanWrite As String = "w"
End Class

''' <summary>
''' Folder sources with the columns DmFolder.SetPropFromRs reads; kDmFolderAllW adds a user's
''' rights (user_id, r, w) on each folder.
''' </summary>
Friend NotInheritable Class TABLENAME
    Public Const kDmFolder As String = "(SELECT f.*, r.name AS repoName, p.path_id AS parent_path_id, p.path_name AS parent_path_name, p.folder_name AS parent_folder_name FROM DM_FOLDER f LEFT JOIN DM_REPOSITORY r ON r.repository_id = f.repository_id LEFT JOIN DM_FOLDER p ON p.folder_id = f.parent_folder_id)"
    Public Const kDmFolderAllW As String = "(SELECT f.*, u.user_id, MAX(u.r) AS r, MAX(u.w) AS w FROM " & kDmFolder & " f JOIN " & DmAuthList.SQLLoadExecQuerySQL & " u ON u.folder_id = f.folder_id GROUP BY f.folder_id, u.user_id)"
End Class

Partial Public Class DmBaseLine
    Private Const ERR_DM_BASELINENOTEXIST As String = "ERR_DM_BASELINENOTEXIST"
    Private Const ERR_DM_BASELINENAMEEXIST As String = "ERR_DM_BASELINENAMEEXIST"
    Private Const ERR_DM_CREATEBASELINE_OK As String = "ERR_DM_CREATEBASELINE_OK"
    Private Const ERR_DM_DELETEBASELINE_OK As String = "ERR_DM_DELETEBASELINE_OK"
    Private Const ACDTXOM_ADD As String = "ACDTXOM_ADD"
    Private Const ACDTXOM_DELETE As String = "ACDTXOM_DELETE"
End Class

Partial Public Class DmFolder
    ''' <summary>The connection's own database.</summary>
    Private Const DbCode_Doc As String = ""
End Class

Public Enum CESENUM_DMLOG_OPTYPE
    kDmLogOpUnknow
    kDmLogOpAdd
    kDmLogOpCreate
    kDmLogOpDelete
    kDmLogOpDeleteTrue
    kDmLogOpDeletePhyPathTure
    kDmLogOpInsert
    kDmLogOpTransfer
    kDmLogOpUpdate
End Enum

Public Enum CESENUM_DMLOG_OBJTYPE
    kObjUnknow
    kObjIsRepository
    kObjIsFolder
    kObjIsDoc
    kObjIsBaseLine
End Enum

Public Enum CESENUM_DMDOC_STATE
    kDmDocStateReadonly
    kDmDocStateCheckedout
End Enum

Public Enum CESENUM_DMDOCS_FILTER
    kFilterFolderId
    kFilterFolderIdIncludeSubDir
    kFilterRepositoryId
    kFilterDocIds
    kFilterDocIdGetLinkDocs
    kFilterRcIdBeLinked
    kFilterDocIdGetDependDocs
    kFilterDocIdGetBeDependDocs
End Enum

''' <summary>The six sort fields of DmDocs, by position (their names are hidden text).</summary>
Public Enum CESENUM_DMDOCS_ORDERBY_FLD
    kOrderBy0
    kOrderBy1
    kOrderBy2
    kOrderBy3
    kOrderBy4
    kOrderBy5
End Enum

Public Enum CESENUM_DMFOLDER_FILTER
    kFilterFolderId
    kFilterPathId
    kFilterPathName
End Enum

Public Enum CESENUM_DMFOLDERS_FILTER
    kFilterRepositoryId
End Enum

Public Enum CesEnum_DocMatch
    EveryDocHasOneRc
    EveryRevisionHasOneRc
End Enum
End Namespace
