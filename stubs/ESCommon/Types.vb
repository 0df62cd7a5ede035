' Stand-in for ESCommon's common structures and enums. Where the callers spell one member in
' several ways, each spelling is a member with the same value.

' One column for a read or write: name, value, data type and, in where lists, the operator.
Public Structure CESType_dbCol
    Public Name As String
    Public Value As Object
    Public DataType As CESEnum_DataType
    Public Op As String
End Structure

Public Structure CESType_ErrInfo
    Public Number As String
    Public Description As String
    Public source As String
End Structure

' The state of a connection to the application server: the fields the site alone reads (the
' others are in SeldaNix.Types.vb).
Partial Public Structure CESType_ConnState
    Public workDir As String
    Public appId As Integer
End Structure

' The signed-in user, the licence count (un, -1 unlimited) and the edition.
Partial Public Structure CESType_LoginState
    Public userId As Integer
    Public userName As String
    Public userLogin As String
    Public agentId As Integer
    Public agentName As String
    Public workAsAgent As Integer
    Public chargeDeptId As Integer
    Public isAdmin As Integer
    Public isDeptAdmin As Integer
    Public isDesigner As Integer
    Public isNoticeAdmin As Integer
    Public isProcessAdmin As Integer
    Public un As Integer
    Public Property edition As Short
End Structure

' Column data types: 1 integer, 2 number, 3 logic, 4 date, 5 text (also 001's ES_DataType_*).
Public Enum CESEnum_DataType
    ES_DataType_Integer = 1
    ES_DataType_Long = 1
    ES_DataType_String = 5
    dt_Int = 1
    ES_Long = 1
    dbInt = 1
    adoInt = 1
    dcint = 1
    dbMoney = 2
    esdtNumber = 2
    esdtLogic = 3
    esdtDate = 4
    esdtText = 5
    dbString = 5
    DataType_String = 5
    dcstring = 5
End Enum

' Field base types, as the "bt" attributes of the templates give them: 1 number, 2 text,
' 3 date, 6 picture.
Public Enum CESEnum_BaseType
    esbReport = 0
    bInt = 1
    xlbtIntger = 1
    BT_Numeric = 1
    bString = 2
    xlbtDate = 3
    BT_DateTime = 3
    bMoney = 4
    xlbtCurrency = 4
    xlbtBytes = 5
    bPicture = 6
    xlbtPic = 6
    bLink = 7
    xlbtLink = 7
    bArea = 8
    Enm_BT_Dept = 9
End Enum

' Field types of a recordset column.
Public Enum CESEnum_FieldType
    fdt_double = 3
    fdt_date = 4
End Enum

Public Enum CESDataTypeEnum
    CESDate = 4
End Enum

' Editions of the licence: 0 the unlicensed one, which the site refuses.
Public Enum CESEnum_Edition
    EDITION_NEWBEE = 0
End Enum

Public Enum CESEnum_AppNo
    App_Server = 0
    esAppEsWeb10 = 1
    AppNo_Web = 1
End Enum

Public Enum CESEnum_LogType
    esLogTypeNormal = 0
End Enum

' Cell editing styles, with the values of the site's own editStyle.
Public Enum editStyle
    textbox = 0
    dropdown = 1
    tree = 2
    list = 3
    dynamic = 4
End Enum
