' Declares shared serializable value types and enums for a logged-in connection, cell edit styles,
' per-row column slots, tree-node data, the start window and how done work items are shown.
Option Strict Off
Option Explicit On 

Imports ESCommon
Imports zenvoRia

'connect info
<Serializable()> Public Structure connInfo
    ''' <summary>
    ''' Being a Structure, a connInfo is copied on every assignment, so fields changed on a copy do
    ''' not reach the stored original.
    ''' </summary>
    Dim UserLoginName As String
    Dim connCount As Integer
    Dim addLogOnLogout As Boolean
    Dim AcctDay As Integer
    Dim HasWorkFlow As Boolean
    Dim workByReplacer As Boolean
    Dim replacerId As Long
    Dim replacerName As String
    Dim loginAppName As String
    Dim loginInfoForShow As String
    <CLSCompliant(False)> Dim m_state As CESType_ConnState
    <CLSCompliant(False)> Dim m_login As CESType_LoginState
    <CLSCompliant(False)> Dim conn As cConnection

End Structure

''' <summary>
''' All hidden and non-editable styles are negative and all input controls are zero or above, so the
''' sign separates them; -2 is not used.
''' </summary>
Public Enum editStyle
    DisplayNone = -5
    VisibitiHidden = -4
    hiddenV = -3
    cantEdit = -1 
    textbox = 0
    dropdown = 1    ' 用html本身的dropdownlist
    tree = 2        ' 用design方式放在表格表单中的treeview
    list = 3        ' 用design方式放在表格表单中的list
    dynamic = 4     ' 用动态生成的treeview,listview,dropdown in TreeView.aspx
End Enum

''' <summary>
''' Each field is an Integer slot named after a row attribute; as a value type, a copy filled in one
''' place does not update another.
''' </summary>
<Serializable()> Public Structure colIndex
    Dim rcId As Integer
    Dim lstFiller As Integer
    Dim wiId As Integer
    Dim lockState As Integer
    Dim dlDate As Integer
    Dim state1 As Integer
    Dim canUpdate As Integer
    Dim CanDelete As Integer
    Dim canExport As Integer
    Dim canPrint As Integer
    Dim isFirst As Integer
    Dim noticeState As Integer
    Dim canLock As Integer
    Dim canUnlock As Integer
End Structure

''' <summary>
''' Tree node record holding a parent key, child keys and display text; sysUsersSet declares its own
''' nested nodeValue, which hides this one inside that class.
''' </summary>
Structure nodeValue
    Dim parent As String
    Dim children() As String
    Dim text As String
End Structure

Public Enum CESEnum_DefaultWin
    none
    myWork
    repFill
    OpenTmp
    newRep
End Enum

Public Enum CesEnum_ShowDoneWiType
    CesShowDoneWiAll = 0
    CesShowDoneWiNo = 1
    CesShowDoneWiFilter = 2
End Enum
