Imports CoDBCommonLib

Namespace SeldaNix
''' <summary>
''' One grant of a folder's ACL: a user or a role, an optional department scope, read and write.
''' </summary>
Public Class DmAuth
    Public authId As Integer
    Public folderId As Integer
    ''' <summary>0 for a user, 1 for a role.</summary>
    Public userOrRole As Integer
    Public userId As Integer
    Public roleId As Integer
    Public deptScope As Integer
    Public deptIds As String = ""
    Public deptNames As String = ""
    Public r As Boolean
    Public w As Boolean

    Public Sub SetPropFromRs(rs As IESRecordset)
        authId = rs.fieldsInt(DmAuthList.C_KeyName_AuthId)
        folderId = rs.fieldsInt(DmAuthList.C_KeyName_FolderId)
        userOrRole = rs.fieldsInt(DmAuthList.C_KeyName_UserOrRole)
        userId = rs.fieldsInt(DmAuthList.C_KeyName_UserId)
        roleId = rs.fieldsInt(DmAuthList.C_KeyName_RoleId)
        deptScope = rs.fieldsInt(DmAuthList.C_KeyName_DeptScope)
        deptIds = rs.fieldsText(DmAuthList.C_KeyName_DeptIds)
        r = rs.fieldsInt(DmAuthList.C_KeyName_Read) <> 0
        w = rs.fieldsInt(DmAuthList.C_KeyName_Write) <> 0
    End Sub
End Class

''' <summary>
''' A user's effective read and write rights on a folder.
''' </summary>
Public Class DmFolderUseAuth
    Public r As Boolean
    Public w As Boolean

    Public Sub New(r As Boolean, w As Boolean)
        Init(r, w)
    End Sub

    Public Sub Init(Optional r As Boolean = False, Optional w As Boolean = False, Optional flag As Boolean = False)
        Me.r = r
        Me.w = w
    End Sub

    Public Sub SetPropFromRs(rs As IESRecordset)
        Init(rs.fieldsInt(DmAuthList.C_KeyName_Read) <> 0, rs.fieldsInt(DmAuthList.C_KeyName_Write) <> 0)
    End Sub
End Class

Partial Public Class DmAuthList
    Friend Const C_KeyName_ObjectId As String = "obj_id"
    Friend Const C_KeyName_BizType As String = "user_or_role"
    Friend Const C_KeyName_FolderId As String = "folder_id"
    Friend Const C_KeyName_UserId As String = "user_id"
    Friend Const C_KeyName_IsInheritance As String = "inherit_super"
    Friend Const C_KeyName_AuthId As String = "auth_id"
    Friend Const C_KeyName_UserOrRole As String = "user_or_role"
    Friend Const C_KeyName_RoleId As String = "role_id"
    Friend Const C_KeyName_DeptScope As String = "dept_scope"
    Friend Const C_KeyName_DeptIds As String = "dept_ids"
    Friend Const C_KeyName_Read As String = "r"
    Friend Const C_KeyName_Write As String = "w"

    Private Const SQLLoadByObjId As String = "(SELECT a.*, a.folder_id AS obj_id FROM DM_FOLDER_AUTH a)"
    ' Grants of every folder above the one named by obj_id.
    Private Const SQLLoadByObjId_Inheritance As String = "(SELECT a.*, f.folder_id AS obj_id FROM DM_FOLDER f JOIN DM_FOLDER p ON f.path_id LIKE p.path_id || '_%' JOIN DM_FOLDER_AUTH a ON a.folder_id = p.folder_id)"
    Private Const SQLLoadAll As String = "DM_FOLDER_AUTH"
    ' A user's grants on a folder, with those of the folders above it when it inherits.
    Friend Const SQLLoadExecQuerySQL As String = "(SELECT f.folder_id, a.user_id, a.r, a.w FROM DM_FOLDER f JOIN DM_FOLDER p ON p.folder_id = f.folder_id OR (f.inherit_super = 1 AND f.path_id LIKE p.path_id || '_%') JOIN DM_FOLDER_AUTH a ON a.folder_id = p.folder_id AND a.user_or_role = 0)"
    Private Const SQLLoadByFolderUserId As String = "MAX(r) AS r, MAX(w) AS w"
    Private Const SQLLoadUserNames As String = "(SELECT a.folder_id, a.user_id, u.user_name FROM DM_FOLDER_AUTH a JOIN ES_USER u ON u.user_id = a.user_id)"
    Private Const SQLDeleteAuths As String = "DM_FOLDER_AUTH"
    Private Const SQLUpdateFolderAuth As String = "DM_FOLDER"
    Private Const SQLUpdateFolderAuthFromSource As String = "DM_FOLDER_AUTH"
    Private Const SQLInsert As String = "DM_FOLDER_AUTH"
End Class
End Namespace
