' Provides the shared helpers of the NFS client UI: Win32 shell and header declarations, a
' ListView column sorter, record classes for remote files, local files and servers, and formatting
' helpers. Remote file entries keep sizes and times as strings, and the formatting helpers turn
' those strings into display text. OpenFileWithDefaultApp tries Excel first, then xdg-open on
' Unix, then ShellExecute, and finally the system Open With dialog. The module-wide g_oClnSettings
' holds the one settings object that the rest of the UI shares, and it is not created here.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Public Module Module1
    Public g_oClnSettings As NFS_UI.NFSClnSettings

    ''' <summary>
    ''' ANSI ShellExecute returns a value greater than 32 on success, and an error code such as
    ''' SE_ERR_NOASSOC otherwise; OpenFileWithDefaultApp branches on exactly these two cases.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Private Const SW_SHOWDEFAULT As Integer = 10
    Private Const SE_ERR_NOASSOC As Integer = 31
    Public Const SW_SHOW As Integer = 5
    ''' <summary>
    ''' Mask flags for ShellExecuteEx; its SHELLEXECUTEINFO needs cbSize set to the structure's size
    ''' before the call.
    ''' </summary>
    Public Const SEE_MASK_INVOKEIDLIST As Integer = 12
    Public Const SEE_MASK_NOCLOSEPROCESS As Integer = &H40
    Public Const SEE_MASK_FLAG_NO_UI As Integer = &H400

    ''' <summary>
    ''' Flag values for mouse_event; they can be ORed, e.g. MOUSEEVENTF_LEFTDOWN Or
    ''' MOUSEEVENTF_LEFTUP gives &amp;H6, a press and release in one call.
    ''' </summary>
    Public Const MOUSEEVENTF_ABSOLUTE As Integer = &H8000 ' absolute move
    Public Const MOUSEEVENTF_LEFTDOWN As Integer = &H2S ' left button down
    Public Const MOUSEEVENTF_LEFTUP As Integer = &H4S ' left button up
    Public Const MOUSEEVENTF_MIDDLEDOWN As Integer = &H20S ' middle button down
    Public Const MOUSEEVENTF_MIDDLEUP As Integer = &H40S ' middle button up
    Public Const MOUSEEVENTF_MOVE As Integer = &H1S ' mouse move
    Public Const MOUSEEVENTF_RIGHTDOWN As Integer = &H8S ' right button down
    '指令类型
    Public Enum operatorType
        MK = 0
        RM = 1
        DELFILE = 2
        UPLOAD = 3
        DOWNLOAD = 4
        RENAMEDIR = 5
        RENAMEFILE = 6
    End Enum

    Public Declare Sub mouse_event Lib "user32" Alias "mouse_event" (ByVal dwFlags As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal cButtons As Integer, ByVal dwExtraInfo As Integer)

    Public Const MAX_PATH As Integer = 260
    Public Const SHGFI_LARGEICON As Integer = &H0
    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_TYPENAME As Integer = &H400
    Public Const SHGFI_DISPLAYNAME As Integer = &H200
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

    ''' <summary>
    ''' Header-control values used together: LVM_GETHEADER gets a ListView's header handle, and
    ''' HDM_SETITEM with an HDITEM whose mask includes HDI_FORMAT changes a column's fmt, e.g.
    ''' adding HDF_SORTUP or HDF_SORTDOWN for a sort arrow.
    ''' </summary>
    Public Const HDM_FIRST As Integer = &H1200
    Public Const HDM_SETITEMW As Integer = (HDM_FIRST + 12)
    Public Const HDM_SETITEM As Integer = HDM_SETITEMW
    Public Const LVM_FIRST As Integer = &H1000 '//ListView messages
    Public Const LVM_GETHEADER As Integer = (LVM_FIRST + 31)
    Public Const HDI_FORMAT As Integer = &H4
    Public Const HDF_LEFT As Integer = 0
    Public Const HDF_RIGHT As Integer = 1
    Public Const HDF_CENTER As Integer = 2
    Public Const HDF_SORTUP As Integer = &H400
    Public Const HDF_SORTDOWN As Integer = &H200
    Public Const HDI_TEXT As Integer = &H2
    Public Const HDF_STRING As Integer = &H4000

    Public Declare Auto Function ExtractIcon Lib "Shell32.dll" Alias "ExtractIcon" (ByVal hInst As IntPtr, ByVal lpszExeFileName As String, ByVal nIconIndex As Integer) As IntPtr
    ''' <summary>
    ''' Declared Auto to match SHFILEINFO's CharSet.Auto, so the fixed-length strings are marshalled
    ''' with the same character width as the function used; cbFileInfo should be the marshalled size
    ''' of SHFILEINFO.
    ''' </summary>
    Public Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As Integer
    Public Declare Auto Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Integer
    ''' <summary>
    ''' Two SendMessage overloads differ only in lParam, so the same message API can pass either a
    ''' plain integer or an HDITEM by reference.
    ''' </summary>
    Public Declare Auto Function SendMessage Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
    Public Declare Auto Function SendMessage Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As HDITEM) As Integer

    <StructLayout(LayoutKind.Sequential)> _
    Structure HDITEM
        Dim mask As UInteger
        Dim cxy As Integer
        Dim pszText As Integer
        Dim hbm As IntPtr
        Dim cchTextMax As Integer
        Dim fmt As Integer
        Dim lParam As Integer
        Dim iImage As Integer
        Dim iOrder As Integer
        Dim type As UInteger '//only used for LVCOLUMN header item
        Dim pvFilter As Integer '//only used for LVCOLUMN header item
    End Structure

    Public Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public hwnd As IntPtr
        Public lpVerb As String
        Public lpFile As String
        Public lpParameters As String
        Public lpDirectory As String
        Public nShow As Integer
        Public hInstApp As Integer
        Public lpIDList As IntPtr
        Public lpClass As String
        Public hkeyClass As IntPtr
        Public dwHotKey As Integer
        Public hIcon As Integer
        Public hProcess As IntPtr
    End Structure

    Public Declare Function ShellExecuteEx Lib "shell32.dll" Alias "ShellExecuteEx" (ByRef SEI As SHELLEXECUTEINFO) As Integer
    ''' <summary>
    ''' ByValTStr with SizeConst makes szDisplayName and szTypeName inline buffers of MAX_PATH and
    ''' 80 characters, which the shell fills in place.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure SHFILEINFO
        Public hIcon As IntPtr '    ' : icon
        Public iIcon As Integer '  ' : icoIndex
        Public dwAttributes As Integer '  ' : SFGAO_ flags
        <VBFixedString(MAX_PATH), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public szDisplayName As String
        <VBFixedString(80), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Sorts ListView rows by one column, with the direction taken from that column's Tag as a
    ''' Boolean: True compares x to y for ascending order, and False swaps them for descending
    ''' order.
    ''' </summary>
    <ComVisible(False)> _
    Public Class ListViewItemComparer
        Implements IComparer
        Private col As Integer = 0 ' col:sort column index
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Try
                If col = 1 Then '0:file/dir name 1:file size 2:date time
                    If CType(CType(x, ListViewItem).ListView.Columns(col).Tag, Boolean) Then
                        ' The size column sorts on the SubItem's Tag read as a Long, not on its
                        ' formatted text, so "2 KB" sorts after "900 Byte".
                        Return CType(CType(x, ListViewItem).SubItems(col).Tag, Long).CompareTo(CType(CType(y, ListViewItem).SubItems(col).Tag, Long))
                    Else
                        Return CType(CType(y, ListViewItem).SubItems(col).Tag, Long).CompareTo(CType(CType(x, ListViewItem).SubItems(col).Tag, Long))
                    End If
                ElseIf col = 2 Then
                    If CType(CType(x, ListViewItem).ListView.Columns(col).Tag, Boolean) Then
                        ' The date column parses the displayed text with CDate, so the text must
                        ' stay in a format CDate accepts under the current culture.
                        Return DateTime.Compare(CDate(CType(x, ListViewItem).SubItems(col).Text), CDate(CType(y, ListViewItem).SubItems(col).Text))
                    Else
                        Return DateTime.Compare(CDate(CType(y, ListViewItem).SubItems(col).Text), CDate(CType(x, ListViewItem).SubItems(col).Text))
                    End If
                Else
                    If CType(CType(x, ListViewItem).ListView.Columns(col).Tag, Boolean) Then
                        ' Every other column uses culture-sensitive string comparison of the
                        ' visible text.
                        Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
                    Else
                        Return String.Compare(CType(y, ListViewItem).SubItems(col).Text, CType(x, ListViewItem).SubItems(col).Text)
                    End If
                End If
            Catch e As Exception
                MsgBox(e.Message)
            End Try
        End Function ' Compare
    End Class ' class ListViewItemComparer

    ''' <summary>
    ''' Describes one remote file or directory; its size and timestamps arrive as strings, and the
    ''' properties format them for display.
    ''' </summary>
    <ComVisible(False)> _
    Public Class FileObjectInfo2
        Public server As ServerObjectInfo = Nothing ' : 服务器的ip和端口号
        Public name As String
        Public path As String ' : FullPath(没有包括文件名称（不以\\412.311.21.3\...的格式）)
        Public type As String ' : 1:file，0:dir
        Public size As String '   : 以字节表示的大小
        Public ctime As String '  : 创建日期
        Public atime As String '  : 最后访问日期
        Public mtime As String '  : 最后修改日期

        Public ReadOnly Property GetSize() As String
            Get
                If type = "0" Then
                    Return ""
                End If
                ' Directories ("0") show an empty size; otherwise the byte count string is
                ' converted to Double and formatted, e.g. "1536" gives "1.5 KB".
                Return GetFormatFileSize(CType(size, Double))
            End Get
        End Property
        Public ReadOnly Property GetCreateTime() As String
            Get
                ' Timestamps are stored as OLE Automation date numbers; Option Strict Off lets the
                ' DateTime convert implicitly to the String return type.
                Return DateTime.FromOADate(CType(ctime, Double))
            End Get
        End Property
        Public ReadOnly Property GetLastAccessTime() As String
            Get
                Return DateTime.FromOADate(CType(atime, Double))
            End Get
        End Property
        Public ReadOnly Property GetLastModifyTime() As String
            Get
                Return DateTime.FromOADate(CType(mtime, Double))
            End Get
        End Property
        ''' <summary>
        ''' Same value as GetLastModifyTime but kept as a DateTime, for comparisons rather than
        ''' display.
        ''' </summary>
        Public ReadOnly Property GetLastWriteTime() As DateTime
            Get
                Return DateTime.FromOADate(CType(mtime, Double))
            End Get
        End Property
    End Class

    <ComVisible(False)> _
    Public Class FileObjectInfo '用于本地的文件 用于打印最后修改时间，文件大小
        Public Type As Short
        Public FullPath As String
        Public Size As Long = 0
        ''' <summary>
        ''' The size is read once here, and only for Type 1; directories keep Size 0, and a file
        ''' that later changes keeps its old size.
        ''' </summary>
        Public Sub New(ByVal _Type As Short, ByVal _FullPath As String)
            Type = _Type
            FullPath = _FullPath
            If Type = 1 Then '文件
                Size = My.Computer.FileSystem.GetFileInfo(FullPath).Length
            End If
        End Sub

        Public ReadOnly Property GetSize() As String
            Get
                If Type = 0 Then '目录
                    Return ""
                End If
                Return GetFormatFileSize(Size)
            End Get
        End Property

        ''' <summary>
        ''' Unlike Size, the modification time is queried from the file system on every read, so it
        ''' fails if the path no longer exists.
        ''' </summary>
        Public ReadOnly Property GetLastModifyTime() As DateTime
            Get
                If Type = 0 Then '目录
                    Return My.Computer.FileSystem.GetDirectoryInfo(FullPath).LastWriteTime
                End If
                Return My.Computer.FileSystem.GetFileInfo(FullPath).LastWriteTime
            End Get
        End Property
    End Class

    <ComVisible(False)> _
    Public Class ServerObjectInfo '表示一个NFSServer
        Public name As String ' : 名称
        Public ip As String '   : ip
        Public port As Short ' :端口号
        Public path As String ' :        连接到服务器后的Path
        ' 下面是支持的所有指令，格式为[指令대]&最后一个字符(保证命令不能为空字符串)
        Public creDir As String
        Public delDir As String
        Public renameDir As String
        Public creFile As String
        Public updFile As String
        Public deleteFile As String
        Public downloadFile As String
        Public listSub As String

        Public Sub New(Optional ByVal _name As String = "")
            name = _name
        End Sub
        ''' <summary>
        ''' Returning the name lets the object be shown as text wherever it is displayed by
        ''' ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return name
        End Function
    End Class
    Public Structure DOWNLOADFILE_TASK
        Public index As Integer ' : task index
        Public OpenFile As Boolean ' : 完成后,打开文件
        Public Sub New(ByVal index As Integer, ByVal OpenFile As Boolean)
            Me.index = index
            Me.OpenFile = OpenFile
        End Sub
    End Structure
    Public Class LoadFileErrorInfo
        Public OperationType As String ' :  [下载任务|上传任务]
        Public ErrorDesc As String ' :      错误描述信息
        Public SourceFilePath As String ' :  源文件路径(包括<<path\filename>>)
        Public CompletePercent As String '  :完成的百分比

        Public Sub New(ByVal type As Integer, ByVal filename As String, ByVal err As String, ByVal percent As Double)
            ' Type 0 gives the download label and any other value gives the upload label.
            OperationType = IIf(type = 0, "下载任务", "上传任务")
            SourceFilePath = filename
            ErrorDesc = err
            ' Str reserves a leading space for the sign of non-negative numbers, so 50 becomes "
            ' 50".
            CompletePercent = Str(percent)
        End Sub
    End Class
    ''' <summary>
    ''' Returns True when some opener started; each step falls through to the next only when it did
    ''' not apply.
    ''' </summary>
    Public Function OpenFileWithDefaultApp(ByVal lpFile As String) As Boolean
        ' For .xls/.xlsx files OpenExcelFile reports True even after its exception message, so no
        ' other opener is tried for them.
        If OpenExcelFile(lpFile) = True Then
            Return True
        End If
        ' No shell32 off Windows: xdg-open hands the file to the desktop's default program.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Try
                Process.Start("xdg-open", """" & lpFile & """")
                Return True
            Catch
                Return False
            End Try
        End If

        Dim lType As Integer
        Dim lpResultType As String

        lType = ShellExecute(0, vbNullString, lpFile, vbNullString, vbNullString, SW_SHOWDEFAULT)
        ' A code of 32 or less other than SE_ERR_NOASSOC gives False with no fallback.
        If lType > 32 Then
            Return True
        ElseIf lType = SE_ERR_NOASSOC Then
            '0:系统中没有注册（或关联）与所选文件类型相对应的应用程序
            lpResultType = "SHELL32 OpenAs_RunDLL " & lpFile
            ' With no associated program, rundll32 runs shell32's OpenAs_RunDLL, which shows the
            ' Open With dialog for the file.
            lType = ShellExecute(0, "open", "rundll32.exe", lpResultType, vbNullString, SW_SHOWDEFAULT)
            If lType > 32 Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function
    Private Function OpenExcelFile(ByVal FileName As String)
        Try
            Dim sExtension As String = IO.Path.GetExtension(FileName)
            If (sExtension <> ".xls" And sExtension <> ".xlsx") Then
                Return False
            End If
            ' The file name is wrapped in quotes so that paths with spaces reach Excel as one
            ' argument.
            Process.Start("EXCEL", """" & FileName & """")
        Catch ex As Exception
            MsgBox("open the excel file[" & FileName & "]occur exception:" & ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Splits a number of seconds into at most hours, minutes and seconds, e.g. 125 gives "2min 5s"
    ''' and 3725 gives "1h 2min 5s"; negative input throws.
    ''' </summary>
    Public Function GetFormatTime(ByVal second As Long) As String
        Dim ret As String = ""
        Select Case second
            Case Is < 0
                Throw New Exception("detected an invalidate time argument")
            Case Is < 60
                Return second.ToString & "s"
            Case Is < 60 * 60
                Return (second \ 60).ToString & "min " & (second Mod 60).ToString & "s"
            Case Else
                ' Builds from the smallest unit up: the seconds first, then the minutes inserted
                ' in front, and the remaining quotient becomes the hours.
                ret = (second Mod 60).ToString & "s"
                second = second \ 60
                ret = ret.Insert(0, (second Mod 60).ToString & "min ")
                second = second \ 60
                Return second.ToString & "h " & ret
        End Select
    End Function

    ''' <summary>
    ''' Anything from 1 to 1023 bytes shows as "1 KB" and zero as "0 KB"; larger sizes are divided
    ''' by 1024 until below 1024, e.g. 1536 gives 1.5 with index 1, so "1.5 KB", rounded to two
    ''' decimals.
    ''' </summary>
    Public Function GetFormatFileSize(ByVal size As Double) As String
        Dim SizeUnit() As String = {"Byte", "KB", "MB", "GB", "TB"}
        Dim index As Integer = 0
        Select Case size
            Case Is < 0
                Throw New Exception("Check the file size less than 0.")
            Case 0
                Return "0 KB"
            Case Is < 1024
                Return "1 KB"
        End Select
        Do While size >= 1024 And index < SizeUnit.Length
            size /= 1024
            index = index + 1
        Loop
        ' Keeps index inside SizeUnit once the loop stops because it ran out of units.
        If index = SizeUnit.Length Then
            index = index - 1
        End If
        Return Math.Round(size, 2) & " " & SizeUnit(index)
    End Function

    ''' <summary>
    ''' Fills each "@" in s, left to right, with the next parameter in brackets, e.g. rmFunc("copy @
    ''' to @", "a", "b") gives "copy [a] to [b]". Once no "@" is left, the remaining parameters are
    ''' ignored.
    ''' </summary>
    Public Function rmFunc(ByVal s As String, ByVal ParamArray Params() As String) As String
        Dim r As Integer
        Dim i As Integer
        If IsArray(Params) Then
            For i = 0 To UBound(Params)
                r = InStr(1, s, "@")
                If r > 0 Then
                    ' The search always restarts at position 1, which works because each "@"
                    ' already replaced is gone from s.
                    s = Mid(s, 1, r - 1) & "[" & Params(i) & "]" & Mid(s, r + 1)
                Else
                    Exit For
                End If
            Next
        End If
        rmFunc = s
    End Function
End Module
