' Builds and saves one operation log: a header row written through the ES_SP_SaveSysLogV2 stored
' procedure, plus detail rows held as DmLogDetail items in this collection. Callers set header
' values with a constructor or Init, add details with NewLog, and then call Save, or they call
' SaveNewLog to do both steps at once. Save writes the header first because that step assigns the
' log id when none is set, and the detail step binds that same id. The commit is reached only when
' both writes succeed. Failures are recorded in m_err and reported as False.
Imports CoDBCommonLib
Imports ESCommon

Namespace SeldaNix
Public Class DmLog
    Inherits BaseDocumentCollection(Of DmLogDetail)

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks>与父类中的New（）具有相同的参数，只是访问修饰符为Public</remarks>
    Public Sub New(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "")
        ' This overload skips Init, so the header fields keep their declared defaults until Init
        ' or NewLog sets them.
        MyBase.New(connState, otherDb, False, False)
    End Sub

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="func_name">section数据，表示函数入口名称</param>
    ''' <param name="desc">描述，可以在函数入口处将显示好的各个参数及其值统一赋给此属性</param>
    ''' <param name="log_id">日志id，为空时在保存时生成</param>
    ''' <param name="ses_id">用户sesId</param>
    ''' <param name="user_id">用户userId</param>
    ''' <param name="user_name">用户userName</param>
    ''' <param name="user_login">用户login</param>
    ''' <param name="op_time">valueDate数据，函数被调用的时间</param>
    ''' <param name="computer">用户操作的计算机</param>
    ''' <param name="ip">用户机器的ip</param>
    ''' <param name="app_no">调用函数的应用号</param>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal func_name As String = "", Optional ByVal desc As String = "", _
                   Optional ByVal log_id As String = "", Optional ByVal ses_id As String = "", _
                   Optional ByVal user_id As Integer = 0, Optional ByVal user_name As String = "", _
                   Optional ByVal user_login As String = "", Optional ByVal op_time As Date = #1/1/1900#, _
                   Optional ByVal computer As String = "", Optional ByVal ip As String = "", _
                   Optional ByVal app_no As Integer = 0)
        ' Uses the base constructor without a connection-state argument, then stores the header
        ' values.
        MyBase.New(False, False)
        Init(func_name, desc, log_id, ses_id, user_id, user_name, _
             user_login, op_time, computer, ip, app_no)
    End Sub

    ''' <summary>
    ''' 功能与构造函数相同
    ''' </summary>
    ''' <param name="func_name">section数据，表示函数入口名称</param>
    ''' <param name="desc">描述，可以在函数入口处将显示好的各个参数及其值统一赋给此属性</param>
    ''' <param name="log_id">日志id，为空时在保存时生成</param>
    ''' <param name="ses_id">用户sesId</param>
    ''' <param name="user_id">用户userId</param>
    ''' <param name="user_name">用户userName</param>
    ''' <param name="user_login">用户login</param>
    ''' <param name="op_time">valueDate数据，函数被调用的时间</param>
    ''' <param name="computer">用户操作的计算机</param>
    ''' <param name="ip">用户机器的ip</param>
    ''' <param name="app_no">调用函数的应用号</param>
    ''' <remarks></remarks>
    Public Sub Init(Optional ByVal func_name As String = "", Optional ByVal desc As String = "", _
                    Optional ByVal log_id As String = "", Optional ByVal ses_id As String = "", _
                    Optional ByVal user_id As Integer = 0, Optional ByVal user_name As String = "", _
                    Optional ByVal user_login As String = "", Optional ByVal op_time As Date = #1/1/1900#, _
                    Optional ByVal computer As String = "", Optional ByVal ip As String = "", _
                    Optional ByVal app_no As Integer = 0)
        ' Every header field is overwritten, so an omitted argument resets its field to the
        ' default instead of keeping an earlier value. For example, Init("F") clears a log id set
        ' before, and Save will then generate a new one.
        m_logId = log_id
        m_sesId = ses_id
        m_desc = desc
        m_userId = user_id
        m_userName = user_name
        m_userLogin = user_login
        m_opTime = op_time
        m_computer = computer
        m_ip = ip
        m_appNo = app_no
        m_funcName = func_name
    End Sub

    ''' <summary>
    ''' 仅仅是创建了logDetail对象并将之添加到集合中，
    ''' 还可以用于构建日志记录时定参数，
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NewLog(Optional ByVal func_name As String = "", Optional ByVal desc As String = "", _
                      Optional ByVal object_id As Integer = 0, Optional ByVal object_type As CESENUM_DMLOG_OBJTYPE = CESENUM_DMLOG_OBJTYPE.kObjUnknow, _
                      Optional ByVal op_type As CESENUM_DMLOG_OPTYPE = CESENUM_DMLOG_OPTYPE.kDmLogOpUnknow, _
                      Optional ByVal op_spec As String = "", Optional ByVal repository_id As Integer = 0, _
                      Optional ByVal path_id As String = "", Optional ByVal content As String = "", _
                      Optional ByVal doc_revision As Integer = 0)

        ' Calling Init with only the name and description resets every other header field,
        ' including the log id, so each NewLog starts a fresh header. Existing details stay in the
        ' list, and the new detail is appended after them.
        Init(func_name, desc)
        ' The log number 1 given here is provisional, because LogDetailv2 renumbers every detail
        ' by its position when saving.
        Add(New DmLogDetail("", 1, object_id, object_type, op_type, op_spec, repository_id, path_id, content, doc_revision))
    End Sub


    ''' <summary>
    ''' 创建并保存属于一次操作的一组日志
    ''' </summary>
    ''' <param name="func_name">被调用的函数名称</param>
    ''' <param name="desc">描述，可以在函数入口处将显示好的各个参数及其值统一赋给此属性</param>
    ''' <param name="object_id">被操作的对象id</param>
    ''' <param name="object_type">被操作的对象类型</param>
    ''' <param name="op_type">操作类型</param>
    ''' <param name="op_spec">为op_type进一步提供信息，</param>
    ''' <param name="repository_id">是空值还是文件夹id</param>
    ''' <param name="path_id">在哪个路径上的操作，是空值还是文件夹id</param>
    ''' <param name="content">操作内容，是空值还是“参数名，public_type的值，参数名，public_type的值，...”这种格式</param>
    ''' <param name="doc_revision">是删除时为0，还是删除是改变为多少</param>
    ''' <remarks></remarks>
    Public Function SaveNewLog(Optional ByVal func_name As String = "", Optional ByVal desc As String = "", _
                        Optional ByVal object_id As Integer = 0, Optional ByVal object_type As CESENUM_DMLOG_OBJTYPE = CESENUM_DMLOG_OBJTYPE.kObjUnknow, _
                        Optional ByVal op_type As CESENUM_DMLOG_OPTYPE = CESENUM_DMLOG_OPTYPE.kDmLogOpUnknow, _
                        Optional ByVal op_spec As String = "", Optional ByVal repository_id As Integer = 0, _
                        Optional ByVal path_id As String = "", Optional ByVal content As String = "", _
                        Optional ByVal doc_revision As Integer = 0) As Boolean
        Try

            m_err.Reset()
            ' The detail is added to the collection before Save runs, so if saving fails it
            ' remains in the list for a later Save.
            NewLog(func_name, desc, object_id, object_type, op_type, op_spec, repository_id, path_id, content, doc_revision)
            ' Save resets m_err itself and records its own errors, so a False from it simply falls
            ' through to Return False.
            If Me.Save Then
                Return True
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex1 As Exception
            m_err.SetError(20101, ex1.Message, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 保存属于一次操作的一组日志，并提交事务
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Save() As Boolean
        Try
            m_err.Reset()
            ' The header must be written first: SysLogv2 fills m_logId when it is empty, and
            ' LogDetailv2 binds that id into every detail row. Swapping these calls would bind an
            ' empty id to the details when none was supplied.
            If Not SysLogv2(m_oDba) Then
                Return False
            End If

            If Not LogDetailv2(m_oDba) Then
                Return False
            End If

            ' The commit is reached only when both writes returned True. If the commit itself
            ' fails, the accessor's error is copied into m_err.
            If Not m_oDba.CommitTrans() Then
                m_err.CheckExecIsOk(m_oDba, "")
                Return False
            End If

            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex1 As Exception
            m_err.SetError(20101, ex1.Message, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 保存一条日志记录
    ''' </summary>
    ''' <param name="oDba"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SysLogv2(ByVal oDba As CoDBCommonLib.IDBAccessor) As Boolean
        ' Session, user and application values always come from the connection state here,
        ' overriding whatever Init stored for them.
        m_sesId = m_oConnState.sesId
        m_userId = m_oConnState.userId
        m_userName = m_oConnState.userName
        m_appNo = m_oConnState.AppNo

        ' An empty log id is replaced by a new system id from DBPub before anything is written,
        ' while a caller-supplied id is kept. If id generation fails, DBPub's error is copied and
        ' no SQL is executed.
        If String.IsNullOrEmpty(m_logId) Then
            m_logId = DBPub.GetSysId_s(m_oDba, CESENUM_SYSID.kSysIdLogId)
            If Not m_err.CheckExecIsOk(DBPub.err) Then
                Return False
            End If
        End If

        Dim sqlSavSysLog As String = ""

        ' The timestamp argument is the database's own current-time expression for oDba's DBMS
        ' type, written into the SQL text instead of being bound as a parameter. The batch ends by
        ' selecting the procedure's output value @Ret.
        sqlSavSysLog = "Declare @Ret int" & vbNewLine & "Exec [ES_SP_SaveSysLogV2] @Ret OutPut," & _
            "?, ?, ?, " & _
        DBPub.SqlFuncDateTime(oDba.DBMSType) & ", ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?" & vbNewLine & "Select @Ret"

        Dim j As Integer = -1
        Dim prams As New cESParams

        ' Parameters are positional, so slot j must match the order of the ? markers. Inserting a
        ' new value means shifting every later index.
        With prams

            '1	@sesId	ntext
            j = j + 1
            .SetText(j, "log_id", m_logId, False, False, "") 'Me.logId有可能比较长

            '2	@note	ntext
            j = j + 1
            .SetText(j, "note", m_sesId, False, False, "")

            '3	@descrip	ntext
            j = j + 1
            .SetText(j, "descrip", m_desc, False, False, "")

            '5	@userId	int
            j = j + 1
            .SetInt(j, "user_id", m_userId, False, "")

            '6	@userName	ntext
            j = j + 1
            .SetText(j, "user_name", m_userName, False, False, "")

            '10	@appNo	int
            j = j + 1
            .SetInt(j, "app_no", m_appNo, False, "")

            '11	@vType	ntext
            j = j + 1
            .SetText(j, "vtype", m_funcName, False, False, "")

            '13	@vId	ntext
            j = j + 1
            ' The session id is bound a second time here: once as the note and again as vid.
            .SetText(j, "vid", m_sesId, False, False, "")

        End With

        ' A failed execution copies the accessor's error into m_err, so Save returns False without
        ' committing.
        If Not oDba.ExecSql(sqlSavSysLog, prams, "", False, 1) Then
            m_err.CheckExecIsOk(oDba, "")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 保存一组日志
    ''' </summary>
    ''' <param name="oDba"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LogDetailv2(ByVal oDba As CoDBCommonLib.IDBAccessor) As Boolean

        Dim j As Integer = -1
        Dim prams As New cESParams


        Dim i As Integer = 0 'nb of log items
        Dim oLogDetail As DmLogDetail

        ' Details are numbered 1, 2, 3 and so on in list order, replacing any logNo they carried.
        ' With three details, the rows get log numbers 1 to 3 under the same log id.
        For Each oLogDetail In list

            i = i + 1
            oLogDetail.logNo = i

            ' j restarts at -1 for each detail, so every detail fills parameter slots 0 through 9
            ' in the column order below.
            j = -1

            With prams
                '1	@sesId	ntext
                j = j + 1
                .SetText(j, "log_id", m_logId, False, False, "") 'same as save to sys_log, Me.logId有可能比较长

                '2	@logNo	int
                j = j + 1
                .SetInt(j, "log_no", oLogDetail.logNo, False, "")

                '3	@objId	int
                j = j + 1
                .SetInt(j, "obj_id", oLogDetail.objectId, False, "")

                '4	@objType	tinyint
                j = j + 1
                .SetInt(j, "obj_type", oLogDetail.objectType, False, "")

                '5	@opType	int
                j = j + 1
                .SetInt(j, "op_type", oLogDetail.opType, False, "")

                '6	@opSpec	ntext
                j = j + 1
                .SetText(j, "op_spec", oLogDetail.opSpec, False, False, "")

                '7	@repId	int
                j = j + 1
                .SetInt(j, "rep_id", oLogDetail.repositoryId, False, "")

                '8	@pathId	ntext
                j = j + 1
                .SetText(j, "path_id", oLogDetail.pathId, False, False, "")

                '9	@cnt	ntext
                j = j + 1
                .SetText(j, "content", oLogDetail.content, False, False, "")

                '10	@docRev	int
                j = j + 1
                .SetInt(j, "doc_rev", oLogDetail.docRevision, False, "")

            End With
        Next

        ' If the insert fails, the accessor's error goes to m_err and False stops Save before the
        ' commit.
        If Not oDba.InsertTable("ES_DM_LOG", prams, "", "") Then
            m_err.CheckExecIsOk(oDba, "")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' These are the header values for the sys log row; an empty log id means one is generated on
    ''' save. The defaults match Init's optional defaults, so a new object and a call to Init() with
    ''' no arguments hold the same state.
    ''' </summary>
    Private m_logId As String = ""
    Private m_sesId As String = ""
    Private m_desc As String = ""
    Private m_userId As Integer = 0
    Private m_userName As String = ""
    Private m_userLogin As String = ""
    Private m_opTime As Date = #1/1/1900#
    Private m_computer As String = ""
    Private m_ip As String = ""
    Private m_appNo As Integer = 0
    Private m_funcName As String = ""

End Class
End Namespace
