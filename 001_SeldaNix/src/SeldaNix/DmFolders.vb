' Loads folder records from the database into this typed collection, either through a plain query
' narrowed by the filter list or through a per-user authorization query. Both loaders clear the
' collection first. They then build positional parameters with an index that starts at -1 and is
' bumped before each use, select the rows, and turn each row into a DmFolder that shares the
' collection's connection state. Each returns True on success, including when no rows match, and
' False after recording the failure in m_err.
Imports CoDBCommonLib
Imports ESCommon

Namespace SeldaNix
''' <summary>
''' 获取DM文件夹集合的方法
''' </summary>
''' <remarks></remarks>
Public Class DmFolders
    Inherits BaseDocumentCollection(Of DmFolder)

    ''' <summary>
    ''' Only GetAll reads this filter list; GetAllWithAuth ignores it. Callers fill it through the
    ''' filters property before calling GetAll.
    ''' </summary>
    Private m_oFilters As New BoFilters(Of CESENUM_DMFOLDERS_FILTER)

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks>为BaseDocumentCollection定义的Friend函数增加了Public访问修饰符</remarks>
    Public Sub New()
        MyBase.New(True, False)
    End Sub

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="connState"></param>
    ''' <remarks>为BaseDocumentCollection定义的Friend函数增加了Public访问修饰符</remarks>
    Public Sub New(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "")
        MyBase.New(connState, otherDb, True, False)
    End Sub

    ''' <summary>
    ''' 筛选条件集合
    ''' </summary>
    ''' <value>筛选条件由筛选类型（XXXFilterApp.CESENUM_...FILTER类型值）和筛选值组成的对象，不同的筛选类型对应的
    ''' 筛选值类型不同，需要根据筛选类型确定筛选值的具体类型</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property filters() As BoFilters(Of CESENUM_DMFOLDERS_FILTER)
        Get
            ' The same instance is returned each time, so filters added through it stay in effect
            ' for later GetAll calls.
            Return m_oFilters
        End Get
    End Property

    ''' <summary>
    ''' 从数据库中获取所有符合筛选条件的DM文件夹对象到集合中
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAll() As Boolean
        Try
            m_err.Reset()

            ' Clearing first means each call replaces earlier results rather than appending to
            ' them. A call that fails partway can leave a partly filled collection.
            Clear()

            Dim prams As New cESParams
            Dim paramIdx As Integer = -1

            '加入筛选条件
            Dim filter As BoFilters(Of CESENUM_DMFOLDERS_FILTER).BoFilter
            If m_oFilters.count > 0 Then
                Dim i As Integer
                For i = 0 To m_oFilters.count - 1
                    filter = m_oFilters(i)        '取一个筛选条件
                    ' Only repository-id filters become query parameters; any other filter type in
                    ' the list is skipped. With two repository filters, paramIdx goes from -1 to 0
                    ' to 1, so they take slots 0 and 1.
                    If filter.filterType = CESENUM_DMFOLDERS_FILTER.kFilterRepositoryId Then
                        paramIdx = paramIdx + 1
                        prams.SetInt(paramIdx, TBCOLNAME.kRepositoryId, CInt(filter.Value), False, "")
                    End If
                Next
            End If

            Dim oRs As IESRecordset
            oRs = m_oDba.SelectTable(TABLENAME.kDmFolder, "", prams, Join(New String() {TBCOLNAME.kDmId, TBCOLNAME.kRepositoryId}, ","), "", "")
            If Not (m_err.CheckExecIsOk(m_oDba, Me.ToString)) Then
                Return False
            End If
            ' No matching rows counts as success and leaves the collection empty.
            If oRs.eof Then
                Return True
            End If

            Dim oDmFolder As DmFolder = Nothing
            Do While Not oRs.eof
                oDmFolder = New SeldaNix.DmFolder(m_oConnState, "")
                ' SetPropFromRs reads the current row, so it must run before MoveNext advances the
                ' recordset.
                oDmFolder.SetPropFromRs(oRs)
                Add(oDmFolder)

                oRs.MoveNext()
            Loop

            Return True
        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As Exception
            ' Non-COM failures are recorded with code 20014 and then fall through to Return False.
            m_err.SetError(20014, ex.Message, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 获取有权限的所有的顶层文件夹
    ''' </summary>
    ''' <param name="userId"></param>
    ''' <param name="onlyGetCanWrite">只获取有新增文档权限的文件夹</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllWithAuth(ByVal userId As Integer, _
                                   Optional ByVal onlyGetCanWrite As Boolean = False) As Boolean
        Try
            m_err.Reset()

            Clear()

            Dim paramIdx As Integer = -1
            Dim prams As New cESParams

            '加入筛选条件
            paramIdx = paramIdx + 1
            ' The user id always takes slot 0. The can-write flag, when requested, takes slot 1
            ' with the value 1.
            prams.SetInt(paramIdx, TBCOLNAME.kUserId, userId, False, "")

            '只获取有新增文档权限的文件夹
            If onlyGetCanWrite Then
                paramIdx = paramIdx + 1
                prams.SetInt(paramIdx, TBCOLNAME.kCanWrite, 1, False, "")
            End If

            Dim oRs As IESRecordset
            oRs = m_oDba.SelectTable(TABLENAME.kDmFolderAllW, "", prams, Join(New String() {TBCOLNAME.kDmId, TBCOLNAME.kRepositoryId}, ","), "", "")
            If Not (m_err.CheckExecIsOk(m_oDba, Me.ToString)) Then
                Return False
            End If
            If oRs.eof Then
                Return True
            End If

            Dim oDmFolder As DmFolder = Nothing
            Do While Not oRs.eof
                oDmFolder = New SeldaNix.DmFolder(m_oConnState, "")
                oDmFolder.SetPropFromRs(oRs)
                ' Unlike GetAll, each folder also gets authorization fields copied from the same
                ' row of this query.
                oDmFolder.SetUseAuthFromRs(oRs)
                Add(oDmFolder)

                oRs.MoveNext()
            Loop

            Return True

        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As Exception
            ' Code 20015 separates this loader's failures from GetAll's 20014.
            m_err.SetError(20015, ex.Message, "")
        End Try
        Return False
    End Function

End Class
End Namespace
