' Stand-in for ESSa11, the application server's system and administration agent: sign-in and
' connection state (ESAgent), the home settings, users, departments, roles, sessions and the
' log. Connecting stores the state. The stand-in holds no licence.

' A server object keeps the connection state it was given (ESCommon.ServerObject).
Public MustInherit Class ESServerObject
    Inherits ESCommon.ServerObject

    Public Sub conn(ByVal state As ESCommon.CESType_ConnState)
        SetState(state)
    End Sub
End Class

' A list the server fills, by 1-based position.
Public Class ESList(Of T)
    Inherits ESServerObject
    Implements IEnumerable
    Private ReadOnly mItems As New List(Of T)

    Public ReadOnly Property Count() As Integer
        Get
            Return mItems.Count
        End Get
    End Property

    Default Public ReadOnly Property item(ByVal index As Integer) As T
        Get
            Return mItems(index - 1)
        End Get
    End Property

    Public Sub Add(ByVal value As T)
        mItems.Add(value)
    End Sub

    ' Clears the last error and adds what item makes of each row the server database gives for
    ' sql with values.
    Protected Function AddRows(ByVal item As Func(Of ESCommon.IRecordset, T), ByVal sql As String, ByVal ParamArray values() As Object) As Boolean
        errNumber = 0 : errDescription = ""
        Dim rs = Db().ExecQuery(sql, ESCommon.ServerDb.P(values))
        Do Until rs.EOF
            Add(item(rs))
            rs.moveNext()
        Loop
        Return True
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mItems.GetEnumerator()
    End Function
End Class

' Sign-in and connection state: SignIn.vb.
Partial Public Class ESAgent
    Public errDescription As String = ""
End Class

Public Class ESAgentClass
    Inherits ESAgent
End Class

' Connecting loads the settings: Users.vb.
Partial Public Class ESHome
    Inherits ESServerObject
    Public acctDay As Object
    Public AllowOuter As Boolean
    Public AutoRegUser As Boolean
    Public RegPrompt As String
    Public EmailContent As String
End Class

Public Class ESHomeClass
    Inherits ESHome
End Class

Public Enum DftWin_Type
    DftWin_NewForm = 4
End Enum

Public Structure CESType_UserOption
    Dim ShowDoneWi As Integer
    Dim WiDateUnit As Integer
    Dim WiDateNum As Integer
    Dim DftWin As Integer
    Dim DftRtId As String
End Structure

Partial Public Class ESUser
    Inherits ESServerObject
    Public Id As Integer
    Public Name As String
    Public login As String
    Public pwd As String
    Public FirstName As String
    Public LastName As String
    Public Email As String
    Public MobilePhone As String
    Public deptId As Integer
    Public deptName As String
    Public BuiltIn As Boolean
    Public isAdministrator As Boolean
    Public isDeptAdmin As Boolean
    Public isDesigner As Boolean
    Public isNoticeAdmin As Boolean
    Public isProcAdmin As Boolean
End Class

Public Class ESUserClass
    Inherits ESUser
End Class

Public Structure CESType_FilterUser
    Dim roleId As Integer
    Dim roleName As String
End Structure

Partial Public Class ESUsers
    Inherits ESList(Of ESUser)
    Protected mFilter As CESType_FilterUser
    Public Sub setFilter(ByVal filter As CESType_FilterUser)
        mFilter = filter
    End Sub
End Class

Public Class ESUsersClass
    Inherits ESUsers
End Class

Partial Public Class ESDept
    Inherits ESServerObject
    Public Id As Integer
    Public Name As String
    Public no As String
    Public superId As Integer
    Public isOrg As Boolean
    Public IsOuter As Boolean
End Class

Public Class ESDeptClass
    Inherits ESDept
End Class

Partial Public Class ESDepts
    Inherits ESList(Of ESDept)
End Class

Public Class ESDeptsClass
    Inherits ESDepts
End Class

Partial Public Class ESRole
    Inherits ESServerObject
    Public Id As Integer
    Public Name As String
    Public BuiltIn As Boolean
End Class

Partial Public Class ESRoles
    Inherits ESList(Of ESRole)
End Class

Public Class ESRolesClass
    Inherits ESRoles
End Class

Public Enum CESEnum_RoleType
    creator = 1
    ESP_ROLE_DEFINE = 2
End Enum

' The roles of one user, each with its roleId.
Partial Public Class ESUserRoles
    Inherits ESList(Of Object)
    Public Sub Connect(ByVal state As ESCommon.CESType_ConnState)
        conn(state)
    End Sub
End Class

' Sessions: SignIn.vb.
Partial Public Class ESSessions
    Inherits ESServerObject
End Class

Public Structure CESType_FilterLog
    Dim userId As Integer
    Dim LogType As Integer
    Dim startDate As String
    Dim endDate As String
    Dim rtId As String
    Dim Desc As String
End Structure

' GetAll: Logs.vb.
Partial Public Class ESLogRecords
    Inherits ESServerObject
    Protected mFilter As CESType_FilterLog
    Public Sub setFilter(ByVal filter As CESType_FilterLog)
        mFilter = filter
    End Sub
End Class

Public Class ESLogRecordsClass
    Inherits ESLogRecords
End Class
