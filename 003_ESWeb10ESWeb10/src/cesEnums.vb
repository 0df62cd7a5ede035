' Declares comparison operators, one enum shared by lookup, access and transfer keys, and a
' serializable page-style record.
Option Strict Off

''' <summary>
''' Operators run from 1 to 10 with no zero, so an unassigned CESEnum_CompOp variable matches none
''' of them.
''' </summary>
Public Enum CESEnum_CompOp
    opEqual = 1         '等于
    opNotEqual = 2      '不等于
    opGT = 3            '大于
    opGE = 4            '大于等于
    opLT = 5            '小于
    opLE = 6            '小于等于
    opBetween = 7       '介于
    opLike = 8          '包含于
    opNotNull = 9       '不为空
    opNull = 10         '为空
End Enum

Namespace inc

    ''' <summary>
    ''' Several groups reuse the same numbers: esByNo, esByPattern, esByLogin and esACCreate are all
    ''' 3, and esById, esACWrite and esGiveTo are all 1. A Select Case or comparison cannot tell
    ''' them apart, and ToString may return any name that shares a value.
    ''' </summary>
    Public Enum esKeyNameForGet      '表名式的键
        esById = 1    '按照编号查找
        esByName = 2    '按照名称查找
        esByNo = 3
        esByRt = 4
        esByPattern = 3
        esByLogin = 3
        esByRepName = 5
        esACWrite = 1
        esACRead = 2
        esACCreate = 3
        esACDesign = 4
        esACTabRead = 5     ' 不能更新的字段
        esACTabWrite = 6     ' 可以更新的字段
        esACTabMap = 7      '可以写数据D
        ' 传送
        esGiveTo = 1
        esGetFrom = 2
    End Enum

    Public Enum esOuterLinkPara
        loginName = 1
    End Enum

    ' 有关页面的风格
    <Serializable()> Public Structure styleInfo
        ''' <summary>
        ''' Holds the server and database names plus settings for the toolbar header, the table head
        ''' and the body rows; colors are strings, and sizes and the set flags are integers.
        ''' </summary>
        Dim Server_style As String
        Dim DBName_style As String

        'toolbar thead风格定义-----------
        Dim thBgColor As String
        Dim thbgFontColor As String
        Dim thbgFontName As String
        Dim thbgFontSize As Integer
        Dim theight As Integer
        Dim setBold As Integer
        Dim setItalic As Integer
        Dim setOverline As Integer
        Dim setUnderline As Integer
        Dim setStrikeout As Integer
        Dim setClrj As Integer

        'head bg info---
        Dim HbgColor As String
        Dim HbgFontColor As String
        Dim HbgFontName As String
        Dim HbgFontSize As Integer
        Dim Htheight As Integer
        Dim setHBold As Integer
        Dim setHItalic As Integer
        Dim setHOverline As Integer
        Dim setHUnderline As Integer
        Dim setHStrikeout As Integer
        Dim setHClrj As Integer
        Dim setHWeight As Integer

        'tbody
        Dim thselBgColor As String       'select背景颜色
        Dim thoverColor As String       'hover时的颜色
        Dim thoutColor As String        '正常状态的颜色
        Dim turnColor1 As String        '翻页工具栏颜色1
        Dim turnColor2 As String        '翻页工具栏颜色2
        Dim turnflag As Integer         '翻页工具栏效果
        Dim pageSize As Integer
    End Structure

End Namespace
