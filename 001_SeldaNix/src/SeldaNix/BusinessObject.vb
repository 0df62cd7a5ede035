' Base for business classes that each hold one database accessor: Connect builds it from remote
' connection settings, or ConnectLocal builds it from a key and file name, both through the same
' creator. connected reports whether an accessor exists. Failures are recorded in the shared error
' object, read through err, errNumber, errDescription and source, and the method returns False
' instead of throwing. Derived classes work through DBAccessor, NewDBAForRPC and CheckAKIsUnique,
' which all rely on the settings stored by the connect methods.
Imports ESCommon
Imports CoDBCommonLib

Namespace SeldaNix
''' <summary>
''' 具有连结Database功能，提供简化版数据库操作功能，具体业务可以继承使用
''' </summary>
Public MustInherit Class BusinessObject
    Protected m_err As CesError = New CesError
    Protected m_oConnState As CESType_ConnState
    Protected m_oDba As CoDBCommonLib.IDBAccessor
    Protected DBPub As DBPub = New DBPub
    Protected m_bExistsDb As Boolean = False

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Connect's Boolean result is discarded here, so callers must check connected or err after
    ''' construction.
    ''' </summary>
    Public Sub New(connState As CESType_ConnState, Optional otherDb As String = "")

        Connect(connState, otherDb)

    End Sub

    ''' <summary>
    ''' dbCode names the database to use when otherDb is empty; "" keeps the connection's own.
    ''' </summary>
    Public Sub New(connState As CESType_ConnState, dbCode As String, otherDb As String)
        Me.New(connState, If(String.IsNullOrEmpty(otherDb), dbCode, otherDb))
    End Sub

    Protected ReadOnly Property DBAccessor As CoDBCommonLib.IDBAccessor
        Get
            Return m_oDba
        End Get
    End Property

    ''' <summary>
    ''' 属性，返回错误信息对象，如果执行出错，可以去该属性获得详细信息
    ''' </summary>
    Public ReadOnly Property err As ICesError
        Get
            Return m_err
        End Get
    End Property

    Public ReadOnly Property errNumber As Integer
        Get
            Return m_err.errNumber
        End Get
    End Property

    Public ReadOnly Property errDescription As String
        Get
            Return m_err.errDescription
        End Get
    End Property

    Public ReadOnly Property source As String
        Get
            Return m_err.source
        End Get
    End Property


    Public ReadOnly Property connected As Boolean
        Get
            Return Not (m_oDba Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' 连结到远程Database
    ''' </summary>
    ''' <param name="otherDb">当其他数据库查看用</param>
    Public Overridable Function Connect(connState As CESType_ConnState, Optional otherDb As String = "") As Boolean
        ' Exceptions are caught below: COM errors keep their own details, and others get code
        ' 10005 with the message and an empty source.
        Try
            m_oConnState = connState

            If Not String.IsNullOrEmpty(otherDb) Then
                ' A non-empty otherDb replaces the database in the stored settings, which
                ' NewDBAForRPC later reuses.
                m_oConnState.db = otherDb
            End If

            ' With assigned = 0 the method returns before m_oDba is assigned, so an accessor from
            ' an earlier connect stays in place and connected can still be True.
            If m_oConnState.assigned = 0 Then
                m_err.SetError(10000, ResourceExternal.assigned0, Me.ToString)
                Return False
            End If

            m_oDba = DirectCast(m_dbaCreator, IDBAccessorCreator).CreateAccessor(m_oConnState.server, m_oConnState.port, m_oConnState.db, m_oConnState.token)
            If m_oDba Is Nothing Then
                m_err.SetError(10006, ResourceExternal.db_connectfail, Me.ToString)
                Return False
            End If

            Return True

        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(10005, ex.Message, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' 连结到本地的DB
    ''' </summary>
    Public Overridable Function ConnectLocal(Optional ByVal key As String = "", Optional ByVal fileName As String = "") As Boolean
        Try
            ' Key and file name are stored before creation so NewDBAForRPC can open another local
            ' accessor from them later.
            m_strKey = key
            m_strFileName = fileName
            m_oDba = DirectCast(m_dbaCreator, IDBAccessorCreator).CreateAccessor_Local(m_strKey, m_strFileName)
            If m_oDba Is Nothing Then
                m_err.SetError(10008, ResourceExternal.db_connectfail, Me.ToString)
                Return False
            End If

            Return True

        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(10007, ex.Message, "")
        End Try

        Return False
    End Function

    Private m_strKey As String
    Private m_strFileName As String
    Private m_dbaCreator As cDBAccessorCreator = New cDBAccessorCreator

    ''' <summary>
    ''' Needs a prior successful Connect or ConnectLocal, because it reads m_oDba.DBMSType. An MS
    ''' Access accessor is rebuilt from the stored key and file name, any other from the stored
    ''' remote settings, each through a new creator, so the result is a second accessor alongside
    ''' m_oDba.
    ''' </summary>
    Protected Function NewDBAForRPC() As CoDBCommonLib.IDBAccessor
        If m_oDba.DBMSType = CoDBCommonLib.IDBMSTypeEnum.MS_ACCESS Then
            Return New cDBAccessorCreator().CreateAccessor_Local(m_strKey, m_strFileName)
        Else
            Return New cDBAccessorCreator().CreateAccessor(m_oConnState.server, m_oConnState.port, m_oConnState.db, m_oConnState.token)
        End If
    End Function


    ''' <summary>
    ''' Returns True only when no other row has fld equal to v. False means either a duplicate
    ''' (errNumber 10003) or a failed query, which callers tell apart through errNumber.
    ''' </summary>
    Protected Function CheckAKIsUnique(v As String, table As String, fld As String, Optional keyFld As String = "", Optional keyV As Integer = 0) As Boolean
        Try
            Dim oParams As New CoDBCommonLib.cESParams
            oParams.SetText(0, fld, v)

            Dim rs As IESRecordset = Nothing

            ' Without keyFld every row of the table is checked, which suits a value for a new
            ' record.
            If String.IsNullOrEmpty(keyFld) Then
                rs = m_oDba.SelectTable(table, Nothing, oParams)
                If m_err.CheckExecIsOk(m_oDba) = False Then
                    Return False
                End If
            Else
                ' With keyFld the row whose key equals keyV is left out, so a record keeping its
                ' own value passes. For example, checking v "A01" with keyV 5 counts only rows
                ' where fld is A01 and keyFld is not 5.
                oParams.SetInt(1, keyFld, keyV)

                Dim s As String = "SELECT * FROM " & table & " WHERE " & fld & "=? AND " & keyFld & "<>?"

                rs = m_oDba.ExecQuery(s, oParams)
                If m_err.CheckExecIsOk(m_oDba) = False Then
                    Return False
                End If
            End If


            If rs.rowCount = 0 Then
                Return True
            Else
                m_err.SetError(10003, m_err.GetErrMsg(ResourceExternal.RepeatVal, v), Me.ToString())
                Return False
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            m_err.SetError(ex)
        Catch ex As Exception
            m_err.SetError(10004, ex.Message, "")
        End Try

        Return False

    End Function

End Class
End Namespace
