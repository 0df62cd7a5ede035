' Holds an in-memory model of sheet tables and their fields. xlRng stores a cell range with its
' sheet index. xlField carries one field's settings plus two ranges, rng0 and rng. xlTable keeps
' its fields in a Collection keyed by LocalName. xlTables keeps tables the same way and can look a
' field up across all tables by the key "F"+id. Most xlTables members swallow errors through On
' Error instead of raising them.
Imports System.Collections.Generic
Imports ESCore11

Public Class xlRng
    Public r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, sheetIdx As Integer

    ''' <summary>
    ''' A non-positive r1, c1 or sheetIdx leaves the old value in place, and a negative r2 or c2
    ''' falls back to the current r1 or c1. On a new range, setRng(3,2) gives 3,2 to 3,2, while
    ''' setRng(0,0,5,5) keeps r1=c1=0 and sets r2=c2=5.
    ''' </summary>
    Friend Sub setRng(r1_ As Integer, c1_ As Integer, Optional ByVal r2_ As Integer = -1, Optional ByVal c2_ As Integer = -1, Optional ByVal sheetIdx_ As Integer = -1)
        If r1_ > 0 Then r1 = r1_
        If c1_ > 0 Then c1 = c1_
        r2 = IIf(r2_ < 0, r1, r2_)
        c2 = IIf(c2_ < 0, c1, c2_)
        If sheetIdx_ > 0 Then sheetIdx = sheetIdx_
    End Sub
    Friend Sub getRngInfo(ByRef r1_ As Integer, ByRef c1_ As Integer, Optional ByRef r2_ As Integer = -1, Optional ByRef c2_ As Integer = -1, Optional ByRef sheetIdx_ As Integer = -1)
        r1_ = r1
        c1_ = c1
        r2_ = r2
        c2_ = c2
        sheetIdx_ = sheetIdx
    End Sub

    ''' <summary>
    ''' sheetIdx is used in neither form. Only the top-left corner goes to CellCombiner, and all
    ''' four corners go to rngAddress.
    ''' </summary>
    Friend Function address(Optional ByVal onlyLeftTopCell As Boolean = False) As String
        With New xlFunc
            If onlyLeftTopCell Then
                address = .CellCombiner(r1, c1)
            Else
                address = .rngAddress(r1, c1, r2, c2)
            End If
        End With
    End Function
    ''' <summary>
    ''' setRng skips non-positive values, but those fields are already 0 on the new instance, so the
    ''' copy still matches the original.
    ''' </summary>
    Friend Function clone() As xlRng
        clone = New xlRng
        clone.setRng(r1, c1, r2, c2, sheetIdx)
    End Function
End Class

Public Class xlField
    Public fldId As Integer, FldName As String, LocalName As String, _
            BaseType As ESCommon.CESEnum_BaseType, sheetId As Integer, headMark As Integer, stdName As String, hasFormula As Boolean, _
            notNull As Boolean, notNullPrompt As String, l As Integer, _
            isLock As Boolean, isHidden As Boolean, _
            linkType As Enum_LinkType, linkRtId As String, _
            linkRtName As String, linkUrl As String, linkPara As String, _
            linkEditMode As Integer, triggerRule As String, linkRtSql As String, linkRtAciU As Integer, _
            stdObject As Object, _
            TreeSeparateFill As Boolean, _
            StdId As String, StdType As CESEnum_StdType, StdFilter As String, StdFilterSpec As String, StdMia As Integer, _
            ListFill As String, NoClear As Boolean, isMerge As Boolean, _
            multiSelList As Boolean, _
            Parent As Object, _
            EditStyle As editStyle
    Public m_oFldStdList As ESxlFldStdList
    Public opCondSpec As String, isUrl As Boolean '操作条件

    Public RtnTypeOnFpMatched As CESEnum_RtnTypeOnFpMatched, RtnOnFpMatched As String '指纹匹配成功时的处理，返回[0]记录集式 返回[1]第一个单元格的值为指定值
    Public RtnOnFpMatchFail As String, ScopeOfFpMatch As CESEnum_ScopeOfFpMatch, RtfIdForFpMatch As Integer, FldMeanForFpMatch As CESEnum_FldMeanForFpMatch
    Public InputFingerPrint As Boolean
    ''' <summary>
    ''' The setters store the given reference as is, so assigning a range shares it with the caller.
    ''' </summary>
    Private m_rng0 As New xlRng, m_rng As New xlRng
    Public Property rng0() As xlRng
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

Public Class xlTable
    Private m_lTabId As Integer
    Public TabName As String
    Private m_sLocalName As String
    Public Style As CESEnum_TabStyle
    Public rng0 As New xlRng
    Public rng As New xlRng
    Public RecNum0 As Integer, RecNum As Integer, iStep As Integer, SheetId As Integer, IsCross As Boolean
    Private m_cFlds As New Collection, m_iExtendable As Integer
    Private m_iExtendable1 As Integer
    Public fldsList As String
    Public MaxRn As Integer ' 最大行数,复合表用到
    '以下在新建单元中用到
    Public Property tabId() As Integer
        Get
            Return m_lTabId
        End Get
        Set(ByVal Value As Integer)
            m_lTabId = Value
            ' Setting tabId also resets LocalName, so tabId=7 gives "T7". Set LocalName after
            ' tabId to keep a custom name.
            m_sLocalName = "T" & Value
        End Set
    End Property
    Public Property LocalName() As String 'lcl emc tablename
        Get
            Return (m_sLocalName)
        End Get
        Set(ByVal Value As String) 'lcl emc tablename
            m_sLocalName = Value
        End Set
    End Property

    Public ReadOnly Property fieldNum() As Integer
        Get
            Return (m_cFlds.Count)
        End Get
    End Property
    Default Public ReadOnly Property fld(ByVal index As Object) As xlField
        Get
            ' A numeric index goes straight to the 1-based Collection without a check and throws
            ' if it is out of range. A non-numeric key is checked with Contains, so an unknown key
            ' returns Nothing.
            If IsNumeric(index) OrElse m_cFlds.Contains(index) Then
                Return m_cFlds(index)
            Else : Return Nothing
            End If
        End Get
    End Property
    Friend Sub addFld(ByVal itm As xlField)
        ' Fields are keyed by LocalName, and Collection.Add throws if that key is already present.
        m_cFlds.Add(itm, itm.LocalName)
    End Sub
    Public Property ExtDownward() As Boolean
        Set(ByVal Value As Boolean)
            m_iExtendable = IIf(Value, 1, 0)
        End Set
        Get
            Return m_iExtendable = 1
        End Get
    End Property
    Public Property ExtRightward() As Boolean
        Get
            Return m_iExtendable1 = 1
        End Get
        Set(ByVal value As Boolean)
            m_iExtendable1 = IIf(value, 1, 0)
        End Set
    End Property
End Class

Public Class xlTables
    Private m_set As New Collection
    Private m_err As ESCommon.CESType_ErrInfo
    Public Function Count() As Integer
        Count = m_set.Count
    End Function
    Public Sub Remove(ByVal index As Object)
        ' Removing a missing index is silently ignored.
        On Error Resume Next
        m_set.Remove(index)
    End Sub
    Public Function exists(ByVal index As Object) As Boolean
        Dim itm As xlTable
        ' If the lookup fails, itm stays Nothing and exists returns False.
        On Error Resume Next
        itm = m_set.Item(index)
        If itm Is Nothing Then
            exists = False
        Else
            exists = True
        End If
    End Function

    Public Function item(ByVal index As Object) As xlTable
        On Error Resume Next
        item = m_set.Item(index)
    End Function

    ''' <summary>
    ''' On error 457 (the key already exists) the new table is dropped and the first table with that
    ''' LocalName is kept.
    ''' </summary>
    Public Sub Add(ByVal itm As xlTable)
        On Error GoTo L1
        m_set.Add(itm, itm.LocalName)
        Exit Sub
L1:
        If Err.Number = 457 Then '键值已经存在
            On Error Resume Next
        End If
    End Sub
    Public Sub clear()
        Dim i As Integer
        On Error GoTo L1
        ' Removing from the last index down keeps the remaining indexes valid during the loop. A
        ' failure is stored in m_err instead of being raised.
        For i = m_set.Count To 1 Step -1
            m_set.Remove(i)
        Next i
        Exit Sub
L1:
        m_err.Number = Err.Number
        m_err.Description = Err.Description
        m_err.source = Err.Source
    End Sub
    ''' <summary>
    ''' Tables are scanned in insertion order, and the first one with a field keyed "F"+rtfId wins.
    ''' For example, rtfId 12 looks for "F12". If no table has it, Nothing is returned.
    ''' </summary>
    Public Function GetFld(ByVal rtfId As Integer) As xlField
        Dim rtf As xlField, ret As xlField, i As Integer, n As Integer

        ret = Nothing
        With m_set
            n = .Count
            For i = 1 To n
                rtf = .Item(i).fld("F" & rtfId)
                If Not (rtf Is Nothing) Then
                    ret = rtf
                    Exit For
                End If
            Next i
        End With
        Return ret
    End Function
End Class
Public Class ESObjects

End Class
