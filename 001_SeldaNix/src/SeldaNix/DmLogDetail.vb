' Holds the values of one detail row of an operation log as public fields, filled all at once by
' the constructor or by Init. DmLog creates these objects, renumbers their logNo in list order,
' and binds each field as one parameter when it writes the detail rows.
Namespace SeldaNix
Public Class DmLogDetail
    Inherits BusinessObject

    Public logId As String = ""
    ''' <summary>
    ''' DmLog renumbers this field when saving, so a value set here is replaced by the item's
    ''' position in the list.
    ''' </summary>
    Public logNo As Integer = 0
    Public objectId As Integer = 0
    ''' <summary>
    ''' Both enum fields are bound as integers when saved.
    ''' </summary>
    Public objectType As CESENUM_DMLOG_OBJTYPE = CESENUM_DMLOG_OBJTYPE.kObjUnknow
    Public opType As CESENUM_DMLOG_OPTYPE = CESENUM_DMLOG_OPTYPE.kDmLogOpUnknow
    Public opSpec As String = ""
    Public repositoryId As Integer = 0
    Public pathId As String = ""
    Public content As String = "" 'original name or new
    Public docRevision As Integer = 0

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks>将日志记录的所有属性看作一组参数，这个函数用于保存默认的属性值</remarks>
    Public Sub New(Optional ByVal log_id As String = "", Optional ByVal log_no As Integer = 0, _
                    Optional ByVal object_id As Integer = 0, Optional ByVal object_type As CESENUM_DMLOG_OBJTYPE = CESENUM_DMLOG_OBJTYPE.kObjUnknow, _
                    Optional ByVal op_type As CESENUM_DMLOG_OPTYPE = CESENUM_DMLOG_OPTYPE.kDmLogOpUnknow, _
                    Optional ByVal op_spec As String = "", Optional ByVal repository_id As Integer = 0, _
                    Optional ByVal path_id As String = "", Optional ByVal content As String = "", _
                    Optional ByVal doc_revision As Integer = 0)
        MyBase.New()
        ' Delegating to Init keeps the defaults and the assignment rules in one place.
        Init(log_id, log_no, object_id, object_type, op_type, op_spec, repository_id, _
            path_id, content, doc_revision)
    End Sub

    ''' <summary>
    ''' 函数功能与构造函数相似
    ''' </summary>
    ''' <remarks>将所有属性作为一组参数，用于批量设置对象的所有属性</remarks>
    Public Sub Init(Optional ByVal log_id As String = "", Optional ByVal log_no As Integer = 0, _
                    Optional ByVal object_id As Integer = 0, Optional ByVal object_type As CESENUM_DMLOG_OBJTYPE = CESENUM_DMLOG_OBJTYPE.kObjUnknow, _
                    Optional ByVal op_type As CESENUM_DMLOG_OPTYPE = CESENUM_DMLOG_OPTYPE.kDmLogOpUnknow, _
                    Optional ByVal op_spec As String = "", Optional ByVal repository_id As Integer = 0, _
                    Optional ByVal path_id As String = "", Optional ByVal content As String = "", _
                    Optional ByVal doc_revision As Integer = 0)
        ' Every field is assigned here, so calling Init on an existing object with fewer arguments
        ' resets the rest to their defaults instead of keeping them.
        With Me
            .logId = log_id
            .logNo = log_no
            .objectId = object_id
            .objectType = object_type
            .opType = op_type
            .opSpec = op_spec
            .repositoryId = repository_id
            .pathId = path_id
            .content = content
            .docRevision = doc_revision
        End With
    End Sub

End Class
End Namespace
