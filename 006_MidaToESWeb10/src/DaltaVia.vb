'■名称：DaltaVia
'■描述：生成DaltaVia

Imports ESCore11
Imports ESCore11.csConst
Imports ESCore11.StrCollection
Imports ESCore11.CESEnum_BtnType
Imports ESCore11.CESEnum_InputType
Imports ESCore11.CESEnum_DebugMsgType
Imports ESCore11.CESEnum_ErrorSource
Imports ESCore11.CESEnum_ErrorLevel
Imports ESCore11.CESEnum_AppNo
Imports ESCore11.CESEnum_VarType
Imports ESCore11.CESEnum_DBType
Imports ESCore11.CESEnum_LoginResult
Imports ESCore11.ESBaseWnd
Imports ESCore11.mdlSystemInfo
Imports ESCore11.mdlUtility
Imports ESCore11.xlFunc
Imports ESSa11
Imports ESSa11.base64


#If False Then ' repeats of 003's classes (BookData.vb, CESTypes.vb, ESObjects.vb): 003's copies are built
''' <summary>
''' Serializable so the whole structure, including its byte arrays and ArrayList members, can go
''' through .NET serialization as one value; the element types of the row and column lists are not
''' fixed by the structure itself.
''' </summary>
<Serializable()> _
Public Structure BookData
    Public TpXml() As Byte
    Public LockArea() As Byte
    Public InputVars As String
    Public ArrV As ArrayList
    Public printProp() As Byte
    Public thisBook As BookProp
    Public rowsHidden As ArrayList
    Public rowsNotStd As ArrayList
    Public rowsStd As ArrayList
    Public colsHidden As ArrayList
End Structure

''' <summary>
''' Because this is a Structure, passing it ByVal hands the callee a copy, so changes a callee makes
''' to m_state or conn reach the caller only when the parameter is ByRef.
''' </summary>
<Serializable()> _
Public Structure connInfo
    Public UserLoginName As String
    Public connCount As Integer
    Public addLogOnLogout As Boolean
    Public AcctDay As Integer
    Public HasWorkFlow As Boolean
    Public workByReplacer As Boolean
    Public replacerId As Long
    Public replacerName As String
    Public loginAppName As String
    Public loginInfoForShow As String
    <CLSCompliant(False)> _
    Public m_state As ESCommon.CESType_ConnState
    <CLSCompliant(False)> _
    Public m_login As ESCommon.CESType_LoginState
    <CLSCompliant(False)> _
    Public conn As zenvoRia.cConnection
End Structure

''' <summary>
''' The negative members are the hidden and read-only states and the non-negative ones are input
''' kinds; -2 has no member.
''' </summary>
Public Enum editStyle
    DisplayNone = -5
    VisibitiHidden = -4
    hiddenV = -3
    cantEdit = -1
    textbox = 0
    dropdown = 1
    tree = 2
    list = 3
    dynamic = 4
End Enum

''' <summary>
''' r1, c1 are the top-left cell, as address shows when onlyLeftTopCell is set, and r2, c2 bound the
''' range with rngAddress; sheetIdx is carried along but not used in building the address.
''' </summary>
Public Class xlRng
    Public r1, c1, r2, c2 As Integer
    Public sheetIdx As Integer
    ''' <summary>
    ''' Non-positive r1_, c1_ or sheetIdx_ leave the current values unchanged, while an omitted or
    ''' negative r2_ or c2_ collapses the range to one row or column; e.g. setRng(3, 2) on a new
    ''' range gives r1=3, c1=2, r2=3, c2=2, sheetIdx=0.
    ''' </summary>
    Friend Sub setRng(ByVal r1_ As Integer, ByVal c1_ As Integer, _
                      Optional ByVal r2_ As Integer = -1, Optional ByVal c2_ As Integer = -1, _
                      Optional ByVal sheetIdx_ As Integer = -1)
        If r1_ > 0 Then r1 = r1_
        If c1_ > 0 Then c1 = c1_
        ' Reads r1 after the assignment above, so the collapse follows the new top row, or the old
        ' one when r1_ was not positive.
        r2 = IIf(r2_ < 0, r1, r2_)
        c2 = IIf(c2_ < 0, c1, c2_)
        If sheetIdx_ > 0 Then
            sheetIdx = sheetIdx_
        End If
    End Sub
    ''' <summary>
    ''' Copies all five values out through ByRef parameters; an omitted optional argument receives
    ''' its value in a temporary that the caller never sees.
    ''' </summary>
    Friend Sub getRngInfo(ByRef r1_ As Integer, ByRef c1_ As Integer, _
                   Optional ByRef r2_ As Integer = -1, _
                   Optional ByRef c2_ As Integer = -1, _
                   Optional ByRef sheetIdx_ As Integer = -1)
        r1_ = r1
        c1_ = c1
        r2_ = r2
        c2_ = c2
        sheetIdx_ = sheetIdx
    End Sub
    ''' <summary>
    ''' A new xlFunc is made on each call, and the address comes entirely from its CellCombiner or
    ''' rngAddress.
    ''' </summary>
    Friend Function address(Optional ByVal onlyLeftTopCell As Boolean = False) As String
        Dim oxlFunc As New xlFunc
        Dim xlRngAddr As String
        With oxlFunc
            If onlyLeftTopCell Then
                Return .CellCombiner(r1, c1)
            Else
                xlRngAddr = .rngAddress(r1, c1, r2, c2)
                Return xlRngAddr
            End If
        End With
    End Function
    ''' <summary>
    ''' Copies through setRng, so r1, c1 or sheetIdx of 0 stay at the new object's default 0 and
    ''' still match the source, but a negative r2 or c2 in the source comes back equal to r1 or c1.
    ''' </summary>
    Friend Function clone() As xlRng
        Dim oRng As New xlRng
        oRng.setRng(Me.r1, Me.c1, Me.r2, Me.c2, Me.sheetIdx)
        Return oRng
    End Function
End Class
''' <summary>
''' Holds one field's settings: identity and base type, edit and display flags, link, standard-list
''' and fingerprint-match options, plus two separate ranges, rng0 and rng.
''' </summary>
Public Class xlField
    Public fldId As Integer
    Public FldName As String
    Public LocalName As String
    Public BaseType As ESCommon.CESEnum_BaseType
    Public sheetId As Integer
    Public headMark As Integer
    Public stdName As String 'Web客户端标准名称
    Public hasFormula As Boolean
    Public notNull As Boolean
    Public notNullPrompt As String
    Public l As Integer 'length
    Public isLock As Boolean
    Public isHidden As Boolean

    Public linkType As Enum_LinkType
    Public linkRtId As String
    Public linkRtName As String
    Public linkUrl As String
    Public linkPara As String
    Public linkEditMode As Integer
    Public triggerRule As String
    Public linkRtSql As String
    Public linkRtAciU As Integer

    Public stdObject As Object
    Public TreeSeparateFill As Boolean
    Public StdId As String
    Public StdType As CESEnum_StdType
    Public StdFilter As String
    Public StdFilterSpec As String
    Public StdMia As Integer
    Public ListFill As String
    Public NoClear As Boolean
    Public isMerge As Boolean
    Public multiSelList As Boolean
    Public Parent As Object 'xlTable
    Public EditStyle As editStyle
    ''' <summary>
    ''' Each field starts with its own empty range objects, so rng0 and rng are Nothing only if a
    ''' caller assigns Nothing through the properties.
    ''' </summary>
    Private m_rng0 As xlRng = New xlRng
    Private m_rng As xlRng = New xlRng
    Public m_oFldStdList As ESxlFldStdList

    Public opCondSpec As String

    Public isUrl As Boolean

    Public InputFingerPrint As Boolean
    Public RtnTypeOnFpMatched As CESEnum_RtnTypeOnFpMatched
    Public RtnOnFpMatched As String
    Public RtnOnFpMatchFail As String
    Public ScopeOfFpMatch As CESEnum_ScopeOfFpMatch
    Public RtfIdForFpMatch As Integer
    Public FldMeanForFpMatch As CESEnum_FldMeanForFpMatch

    ''' <summary>
    ''' The setter keeps the given reference rather than a copy; pass xlRng.clone when the caller
    ''' will keep changing its own object.
    ''' </summary>
    Public Property rng0() As xlRng '原单元格区域
        Get
            Return m_rng0
        End Get
        Set(ByVal value As xlRng)
            m_rng0 = value
        End Set
    End Property
    Public Property rng() As xlRng
        Get
            Return m_rng
        End Get
        Set(ByVal value As xlRng)
            m_rng = value
        End Set
    End Property
End Class
''' <summary>
''' Keeps its fields in a Collection keyed by each field's LocalName; fld and addFld are the only
''' access to that collection.
''' </summary>
Public Class xlTable
    Private m_lTabId As Integer
    Public TabName As String
    Private m_sLocalName As String
    Public Style As CESEnum_TabStyle
    Public rng0 As New xlRng
    Public rng As New xlRng
    Public RecNum0 As Integer
    Public RecNum As Integer
    Public iStep As Integer
    Public SheetId As Integer
    Public IsCross As Boolean
    Private m_cFlds As New Collection
    Private m_iExtendable As Integer
    Private m_iExtendable1 As Integer

    Public fldsList As String
    Public MaxRn As Integer
    ''' <summary>
    ''' Setting tabId also overwrites LocalName with "T" plus the id, e.g. tabId = 7 gives "T7", so
    ''' a custom LocalName must be assigned after tabId.
    ''' </summary>
    Public Property tabId() As Integer
        Get
            Return m_lTabId
        End Get
        Set(ByVal Value As Integer)
            m_lTabId = Value
            m_sLocalName = "T" & CStr(Value)
        End Set
    End Property
    Public Property LocalName() As String
        Get
            Return m_sLocalName
        End Get
        Set(ByVal value As String)
            m_sLocalName = value
        End Set
    End Property
    Public ReadOnly Property fieldNum() As Integer
        Get
            Return m_cFlds.Count
        End Get
    End Property
    ''' <summary>
    ''' A numeric index skips the Contains check and goes straight to Collection.Item as a one-based
    ''' position, so an out-of-range position raises an error, while an unknown key returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property fld(ByVal index) As xlField
        Get
            If IsNumeric(index) OrElse m_cFlds.Contains(index) Then
                Return m_cFlds.Item(index)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Keyed by LocalName, which fld and xlTables.GetFld look up; adding a second field with the
    ''' same LocalName makes Collection.Add throw.
    ''' </summary>
    Friend Sub addFld(ByVal itm As xlField)
        m_cFlds.Add(itm, itm.LocalName)
    End Sub
    ''' <summary>
    ''' Stored as 0 or 1 in an Integer; the getter reads only 1 as True.
    ''' </summary>
    Public Property ExtDownward() As Boolean
        Get
            Return m_iExtendable = 1
        End Get
        Set(ByVal Value As Boolean)
            m_iExtendable = IIf(Value = True, 1, 0)
        End Set
    End Property
    Public Property ExtRightward() As Boolean
        Get
            Return m_iExtendable1 = 1
        End Get
        Set(ByVal Value As Boolean)
            m_iExtendable1 = IIf(Value = True, 1, 0)
        End Set
    End Property
End Class
''' <summary>
''' Tables are keyed by LocalName, and every member except clear swallows collection errors instead
''' of raising them.
''' </summary>
Public Class xlTables
    Private m_set As New Collection
    Private m_err As ESCommon.CESType_ErrInfo
    Public Function Count() As Integer
        Return m_set.Count
    End Function
    ''' <summary>
    ''' Errors are ignored, so removing a missing key or position does nothing.
    ''' </summary>
    Public Sub Remove(ByVal index)
        On Error Resume Next
        m_set.Remove(index)
    End Sub
    ''' <summary>
    ''' A failed lookup is skipped under Resume Next, which leaves mTable as Nothing and so returns
    ''' False.
    ''' </summary>
    Public Function exists(ByVal index) As Boolean
        Dim mTable As xlTable
        On Error Resume Next
        mTable = m_set(index)
        If mTable Is Nothing Then
            exists = False
        Else
            exists = True
        End If
    End Function
    ''' <summary>
    ''' On a missing index the error resumes past the Return, and the function yields Nothing.
    ''' </summary>
    Public Function item(ByVal index) As xlTable
        On Error Resume Next
        Return m_set(index)
    End Function
    ''' <summary>
    ''' Any error from Add is swallowed, so a table whose LocalName is already present is left out
    ''' and the caller gets no signal.
    ''' </summary>
    Public Sub Add(ByVal itm As xlTable)
        On Error GoTo e
        m_set.Add(itm, itm.LocalName)
        Exit Sub
e:
        If Err.Number = 457 Then
            On Error Resume Next
        End If
    End Sub
    Public Sub clear()
        Dim i As Integer
        On Error GoTo e

        ' Removing from the last position down keeps the positions still to be visited valid; an
        ' error stops the loop and is kept in m_err.
        For i = m_set.Count To 1 Step -1
            m_set.Remove(i)
        Next i
        Exit Sub
e:
        m_err.Number = Err.Number
        m_err.Description = Err.Description
        m_err.source = Err.Source
    End Sub
    ''' <summary>
    ''' Looks in each table, in collection order, for the key "F" plus rtfId, e.g. rtfId 12 looks up
    ''' "F12", and returns the first match or Nothing; a field is found only if it was added with
    ''' that LocalName.
    ''' </summary>
    Public Function GetFld(ByVal rtfId As Integer) As xlField
        Dim i As Integer
        Dim mTable As xlTable
        Dim mField As xlField = Nothing
        For i = 1 To m_set.Count
            mTable = m_set.Item(i)
            GetFld = mTable("F" & CStr(rtfId))
            If Not (GetFld Is Nothing) Then
                mField = GetFld
                Exit For
            End If
        Next i
        GetFld = mField
    End Function
End Class
Public Class ESObjects
End Class
#End If

''' <summary>
''' Exposed to COM, reporting failure through a False result plus errNumber and errDesc instead of
''' exceptions; conn fills thisConn.m_state, which NewCase then reads and changes, so conn has to
''' run first.
''' </summary>
<ComClass(DaltaVia.ClassId, DaltaVia.InterfaceId, DaltaVia.EventsId)> _
Public Class DaltaVia

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "A84271BA-84F7-471C-BF60-2DA7B0AAEC18"
    Public Const InterfaceId As String = "E32E9BA4-D99C-49BD-8939-9535E8CBE729"
    Public Const EventsId As String = "DC2CD103-8307-4BC7-960A-0EDD464FFE4D"
#End Region

    ''' <summary>
    ''' Overwritten only by pushErr_; a later successful call does not clear them, so read them only
    ''' after a False result.
    ''' </summary>
    Private _errNumber As Integer
    Private _errDesc As String
    Private thisConn As connInfo
    Private m_oBook As WebBook
    Public Function errNumber() As Integer
        Return _errNumber
    End Function
    Public Function errDesc() As String
        Return _errDesc
    End Function
    Private Sub ResetErr_()
        _errNumber = 0
        _errDesc = ""
    End Sub
    Private Sub pushErr_(ByVal num As Integer, ByVal desc As String)
        _errNumber = num
        _errDesc = desc
    End Sub

    ''' <summary>
    ''' Returns True only when both the ESAgent state lookup for the web app and localDB.NewDB
    ''' succeed; COM errors keep their own code, and any other exception is recorded as -64.
    ''' </summary>
    Public Function conn(ByVal server As String, ByVal port As Integer) As Boolean
        Dim oESAg As ESSa11.ESAgent
        oESAg = New ESSa11.ESAgent
        Try
            thisConn.m_state = oESAg.getConnState(server, port, Nothing, Nothing, "", ESCommon.CESEnum_AppNo.AppNo_Web)
            localDB.NewDB(Me.thisConn, "")

        Catch ers As System.Runtime.InteropServices.COMException
            ' Builds the description as declaring type full name, a dot, the method name, then ":
            ' " and the message, so the failing COM member can be identified.
            pushErr_(ers.ErrorCode, ers.TargetSite.DeclaringType.FullName & "." & ers.TargetSite.Name & ": " & ers.Message)
            Return False
        Catch ex As System.Exception
            pushErr_(-64, ex.Message)
            Return False
        Finally
            oESAg = Nothing
        End Try
        Return True
    End Function

    Public Function NewCase(ByVal db As String, ByVal rtId As String, ByVal userId As Integer, Optional ByVal initData As String = "", Optional ByVal appId As Integer = 0) As Boolean
        Dim oESM As ESM
        Dim oTransPara As Hashtable
        Dim oBookProp As BookProp
        Dim oNewBook As BaseBook
        Dim sRcId As String
        Dim sCaseNote As String
        oESM = New ESM
        Try
            ' 服务器连接
            If thisConn.m_state.db <> db Then
                thisConn.m_state.db = db
                thisConn.m_state.appId = appId
                oESM.connect(Me.thisConn.m_state, thisConn.conn, 1)
                ' 确保相关表存在
                oESM.CreateLocalTabs()
            End If
            '实例化一个新的WebBook
            m_oBook = New WebBook(Me.thisConn, Me.thisConn.conn)
            oBookProp = New BookProp(False, rtId, "", "")
            '-----------------看看是不是有初始数据
            If initData.Length > 0 Then
                oTransPara = New Hashtable
                ' 转换为hashtable形式
                MakeTransPara_(oTransPara, initData)
                ' hasTransData is True only when at least one "i" key was parsed from initData.
                oBookProp.hasTransData = (oTransPara.Count > 0)
            End If
            oNewBook = m_oBook.NewBook(oBookProp, userId, "", "", oTransPara)

            ' A nonzero book error is raised here so that the Catch blocks below record it; the
            ' Return after Err.Raise is never reached.
            If (m_oBook.errNumber) Then
                Err.Raise(m_oBook.errNumber, , m_oBook.errDesc)
                Return False
            End If
            '-----------创建本地数据库（包括创建表，索引之类的）
            If oNewBook.xl_2_localDb = False Then Throw New Exception(oNewBook.ErrDescription)
            '-------------保存工作区状态
            ' 连接数据库
            oESM.connect(Me.thisConn.m_state, Me.thisConn.conn, 1)
            ''<----------保存单据状态
            ' 保存单据运行时的状态元素，并返回rcid（记录id号码）
            If Not oESM.CaseSave(oNewBook.BookProp.kk, oNewBook.BookProp.RtId, oNewBook.BookProp.RcId, oNewBook.BookProp.IsNew, oNewBook.BookProp.WiId, CInt(oNewBook.BookProp.wftId), oNewBook.BookProp.wftName, False, userId, sCaseNote, Nothing, sRcId, False, Nothing, Nothing, Nothing, False, "", False) Then
                ' A failed CaseSave is turned into an exception in the same way, so the method
                ' returns False with the error recorded.
                Err.Raise(oESM.errNumber, , oESM.errDescription)
                Return False
            End If
        Catch ers As System.Runtime.InteropServices.COMException
            pushErr_(ers.ErrorCode, ers.TargetSite.DeclaringType.FullName & "." & ers.TargetSite.Name & ": " & ers.Message)
            Return False
        Catch ex As Exception
            pushErr_(-124, ex.Message)
            Return False
        Finally
            oESM = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Walks three levels below the root element and groups each bottom element's "v" attribute
    ''' under its "i" attribute, in document order; e.g. two elements with i="5" and values "a" then
    ''' "b" give the key "5" with the list "a", "b", appended to any list already there.
    ''' </summary>
    Private Sub MakeTransPara_(ByRef TransPara As Hashtable, ByVal data As String)
        Const GET_ATTR_Id As String = "i"
        Const GET_ATTR_VALUE As String = "v"
        If Not data Is Nothing Then
            ' Nothing or an empty string leaves TransPara unchanged.
            If data.Length = 0 Then Return
            Dim oDoc As Xml.XmlDocument
            Dim oRGNode As Xml.XmlElement
            Dim oDFNode As Xml.XmlElement
            Dim oCNode As Xml.XmlElement
            Dim oPNode As Xml.XmlElement
            Dim sRtfId As String
            Dim sValue As String
            Dim oarrV As ArrayList
            oDoc = New Xml.XmlDocument
            ' With no resolver, LoadXml does not fetch external resources such as DTDs referenced
            ' by the data.
            oDoc.XmlResolver = Nothing
            oDoc.LoadXml(data)
            oRGNode = oDoc.DocumentElement
            ' The loop variables are typed XmlElement, so each of these levels must contain only
            ' elements; a text or comment node fails the cast, and NewCase reports that as error
            ' -124.
            For Each oPNode In oRGNode
                For Each oDFNode In oPNode.ChildNodes
                    For Each oCNode In oDFNode.ChildNodes
                        sRtfId = oCNode.GetAttribute(GET_ATTR_Id)
                        sValue = oCNode.GetAttribute(GET_ATTR_VALUE)
                        If TransPara.ContainsKey(sRtfId) Then
                            oarrV = TransPara.Item(sRtfId)
                        Else
                            oarrV = New ArrayList
                            TransPara.Add(sRtfId, oarrV)
                        End If
                        oarrV.Add(sValue)
                    Next
                Next
            Next
        End If
    End Sub
End Class
