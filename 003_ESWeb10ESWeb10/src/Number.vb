Imports System.Text.RegularExpressions
'********************************************************************
'功能: 将数据依数据格式格式化入字串中.
' 类型: 基于 .net 版本; 原名 numberFormat.vb
'==========================================================


Public Class Number
  Private m_V As String

  Public Sub New(ByVal v As String)
    m_V = v
  End Sub

  Private m_sTxt As String = ""
  Private r As New Regex("")
  Public Overrides Function toString() As String
    If m_sTxt.Length = 0 Then
      m_sTxt = m_V
    End If
    Return m_sTxt
  End Function

  ' *****************************************************************
  '功能: 此函数为主要函数. 依 m_V 及 format 代码, 生成其结果字符串(m_sTxt)
  '参数: sNfl 为 String 类型的格式代码
  ' *****************************************************************
  Public Sub numberFormat(ByVal sNfl As String)
    Dim aryNfl As String(), parts2 As Match
    ' 若数据非数字, 则以文字原样传回即可
    If Not IsNumeric(m_V) Then
      Exit Sub
    End If
    parts2 = Regex.Match(sNfl, "^([^;]+);$")
    If parts2.Success Then
      sNfl = parts2.Groups(1).ToString
    End If
    sNfl = Regex.Replace(sNfl, "(_.?)|(\**)", "")
    sNfl = Regex.Replace(sNfl, "\[[^\]$][^\]]*\]", "") ' 去掉颜色及条件代码, 如 [Red]
    sNfl = Regex.Replace(sNfl, "^\s+|\s+$", "")

    aryNfl = sNfl.Split(";")
    If aryNfl.Length = 1 Then
      m_sTxt = createTerminalFormat(sNfl)
      Exit Sub
    ElseIf aryNfl.Length = 2 Then
      If CType(m_V, Double) < 0 Then
        m_V = Math.Abs(CType(m_V, Double)).ToString() ' 负数格式显示绝对值
        Me.numberFormat(aryNfl(1)) ' 负数格式
      Else
        Me.numberFormat(aryNfl(0)) ' 正数和0格式
      End If
    ElseIf aryNfl.Length >= 3 Then
      If CType(m_V, Double) < 0 Then
        m_V = Math.Abs(CType(m_V, Double)).ToString() ' 负数格式显示绝对值
        Me.numberFormat(aryNfl(1)) ' 负数格式
      ElseIf CType(m_V, Double) = 0 Then
        Me.numberFormat(aryNfl(2)) ' 零值格式
      Else
        Me.numberFormat(aryNfl(0)) ' 正数格式
      End If
    End If
  End Sub

  ' 参考url: http://office.microsoft.com/zh-cn/excel/HP030430262052.aspx

  ''' <summary>
  ''' 依 format 输出其结果字符串
  ''' </summary>
  ''' <param name="format">数值的格式代码</param>
  ''' <returns>依 format 代码格式化的 value 字符串模样</returns>
  Private Function createTerminalFormat(ByVal format As String) As String
    Dim arrOut(), arrFmt(), rstr, strFmt, scix, injectVal As String
    Dim ldigits, rdigits, scidigits As Integer
    Dim showsign, usesthousand As Boolean
    Dim parts As Match
    Dim sci As sci
    Dim rounded As Double

    ' 如果格式中没有数值代码, 则返回空字符串
    If format.Length > 0 And Not Regex.IsMatch(format, "[0#?]") Then Return "" '输出文字格式时,返回空字符串

    ' 准备格式和输出
    injectVal = m_V
    usesthousand = False
    strFmt = format
    rstr = ""
    ldigits = 0
    rdigits = 0
    scidigits = 0
    showsign = False
    scix = ""
    '算法需要, 搜寻本身代码是否含零点以后有 e, 是的话分查出之顿数至正确变量代入
    parts = Regex.Match(format, "\..*(e|E)([+-]?)(0+)")
    If parts.Success Then
      scix = parts.Groups(1).ToString
      showsign = (parts.Groups(2).ToString = "+")
      scidigits = parts.Groups(3).Length
      format = Regex.Replace(format, "(e|E)([+-]?)(0+)", "")
    End If
    '搜寻本身代码是否含零点
    parts = Regex.Match(format, "^([^.]*)\.(.*)$")
    If parts.Success Then
      strFmt = Regex.Replace(parts.Groups(1).ToString, "\.", "") '零点以前(连同后面的","共有几个)
      rstr = Regex.Replace(parts.Groups(2).ToString, "\.", "") '零点以后(连同"#","0"共有几个)
    End If
    '如有 % 代码, 在真值基础上多乘 100
    '如有 , 代码, 在真值基础上每个多除一千
    If format.IndexOf("%") >= 0 Then
      injectVal *= 100
    End If
    parts = Regex.Match(strFmt, "(,+)(?:$|[^0#?,])") '搜寻 "," 之后是否为字串结尾或 "0#?," 以外的符号
    If parts.Success Then
      injectVal = injectVal / (1000 ^ parts.Groups(1).Length)
    End If

    '消除千位或以上后面的 "," 代码
    If Regex.IsMatch(strFmt, "[0#?],[0#?]") = True Then
      usesthousand = True
    End If
    If (parts.Success Or usesthousand = True) Then
      strFmt = Regex.Replace(strFmt, ",", "")
    End If

    parts = Regex.Match(strFmt, "0[0#?]*")
    If parts.Success Then
      '0+前面存在的个数
      ldigits = parts.Groups(0).Length '取得 0 以前有多少个数
    End If
    parts = Regex.Match(rstr, "[0#?]*")
    If parts.Success Then
      '0+前面存在的个数
      rdigits = parts.Groups(0).Length '取得 0 以后有多少个数
    End If
    '以下开始格式输出
    If scidigits > 0 Then
      sci = toScientific(injectVal, ldigits, rdigits, scidigits, showsign)
      arrFmt = New String() {sci.l, sci.r}
    Else
      rounded = Math.Round(CType(injectVal, Double), rdigits, MidpointRounding.AwayFromZero) '四舍五入到某位小数数
      arrOut = rounded.ToString("F" & rdigits).Split(".")
      arrOut(0) = IIf(injectVal < 0, "-", "") & IIf(injectVal < 0, arrOut(0).Substring(1), arrOut(0)).PadLeft(ldigits, "0")
      arrFmt = arrOut
    End If

    If usesthousand = True Then
      arrFmt(0) = addSeparators(arrFmt(0)) '加入千位动作
    End If
    arrFmt(0) = StrReverse(injectIntoFormat(StrReverse(arrFmt(0)), StrReverse(strFmt), True)) '将数据依格式格式化入字串; object 转成字串类型
    If rdigits > 0 Then
      arrFmt(1) = injectIntoFormat(arrFmt(1), rstr, False) '将数据依格式格式化入字串; object 转成字串类型
    End If
    If scidigits > 0 Then
      arrFmt(1) = Regex.Replace(arrFmt(1), "(\d{" & rdigits & "})", "$1" & scix & sci.s) '将数据依格式格式化入字串; object 转成字串类型
    End If
    Return Join(arrFmt, ".") '输出结果
  End Function

  ' *****************************************************************
  ' Function  : injectIntoFormat
  ' Purpose   : 将数据依数据格式格式化入字串中.
  ' param  val: 要格式化的数值
  ' param  fmt: 格式的设定值
  ' Input     : val, fmt, 及若有零时或不是数时要显示的值(stuffExtras)
  ' Output    : val(即格式化了的数值)
  ' *****************************************************************
  Private Function injectIntoFormat(ByVal val As String, ByVal format As String, ByVal stuffExtras As Boolean)
    Dim occ1 As Integer = 0, occ2 As Integer = 0 'represent the characters we are looking at in each string
    Dim newval As String = "", negative As Boolean

    'a negative pattern will have a trailing '-' sign--get rid of it for now and treat it separately
    If val(val.length - 1) = "-" Then
      val = val.substring(0, val.length - 1)
      negative = True
    End If
    Dim rx As New Regex("")

    '遍历 format 的可处理值代码: "0", "#", "?"
    While ((occ1 < format.Length) And (occ2 < val.Length) And rx.IsMatch(format.Substring(occ1), "[0#?]"))
      If Regex.IsMatch(format(occ1), "[0#?]") Then
        '可处理值代码跟随时, 将文字跟随加入输出结果
        If Not (val(occ2) = "-") Then
          newval += val(occ2) ' 是"数值部分"
        Else
          newval += "0" ' 是"零值"
        End If
        occ2 += 1
      Else
        '不可处理值代码跟随时, 将文字跟随加入输出结果
        newval += format(occ1)
      End If
      occ1 += 1
    End While

    '输出上限显示补空格代码后的部分结果
    If (negative And occ2 = val.Length) Then
      newval += "-"
    End If

    '若有东西(还没有输出)且应该加入, 就加入结果
    If (occ2 < val.Length) Then
      If (stuffExtras) Then
        newval += val.Substring(occ2)
      End If
      If (negative) Then
        newval += "-"
      End If
    End If

    '将格式中剩余的都加入结果--单元格格式比较长与数据需要显示的数值都超过, 以文字处理
    If occ1 < format.Length Then
      newval += format.Substring(occ1)
    End If

    '去掉 "#" 及双引号, 将 "?" 换成空格(Excel(R))
    Return Regex.Replace(Regex.Replace(Regex.Replace(newval, "#", ""), """", ""), "\?", " ")
  End Function

  Private Function addSeparators(ByVal val As String) As String
    val = StrReverse(val) '将数值中的整数位以每逢三位加逗号
    Dim rx As New Regex("")
    val = Regex.Replace(val, "(\d{3})", "$1,")
    val = StrReverse(val)
    val = Regex.Replace(val, "^(-)?,", "$1") '消除多余的", " 代码
    Return val
  End Function

  ''' <summary>
  ''' 取得数值的科学解
  ''' </summary>
  ''' <param name="val">目标数值</param>
  ''' <param name="ldigits">预定义左部(整数部)数字位数</param>
  ''' <param name="rdigits">预定义右部(小数部)数字位数</param>
  ''' <param name="scidigits">预定义指数(Exponent)数字位数</param>
  ''' <param name="showsign">型符号</param>
  ''' <returns>科学解 sci 结构体</returns>
  Private Function toScientific(ByVal val, ByVal ldigits, ByVal rdigits, ByVal scidigits, ByVal showsign) As sci
    Dim temp, sciSign, expoSign As String, expo As Integer
    With toScientific
      .l = ""
      .r = ""
      .s = ""
    End With
    expoSign = ""
    temp = Math.Abs(CType(val, Double)).ToString("F" & ldigits + rdigits + 1 + fracZeros(CType(val, Double))).trim("0") 'to fixed string
    sciSign = Math.Round(CType(Regex.Replace(temp.Replace(".", "").TrimStart("0"c), "(\d{" & ldigits + rdigits & "})(.*)", "$1.$2"), Double)).ToString("F0") '"Left part only method"四舍五入到某位数
    If sciSign.Length >= ldigits Then
      sciSign = sciSign.substring(0, CType(ldigits, Integer)) & "." & sciSign.substring(CType(ldigits, Integer))
    Else
      sciSign += "."
    End If

    '取指数并定左部
    expo = temp.IndexOf(".") - temp.IndexOfAny("123456789".ToCharArray()) - sciSign.IndexOf(".")
    If expo < 0 Then
      expo += 1
    End If
    toScientific.l = IIf(val < 0, "-", "") + sciSign.Substring(0, sciSign.IndexOf(".")).PadLeft(CType(ldigits, Integer), "0")
    toScientific.r = sciSign.Substring(sciSign.IndexOf(".") + 1)

    '定指数底数指示符, 将其金额输出化得到指数
    If expo < 0 Then
      expoSign = "-"
    ElseIf showsign Then
      expoSign = "+"
    End If
    toScientific.s = expoSign + Math.Abs(expo).ToString("F0").PadLeft(CType(scidigits, Integer), "0")
    Return toScientific
  End Function

  Private Function fracZeros(ByVal v As Double) As Integer
    v = Math.Abs(v)
    If v = 0 OrElse v >= 1 Then Return 0
    Return CInt(-Math.Floor(Math.Log10(v)))
  End Function

  Structure sci
    Public l As String
    Public r As String
    Public s As String
  End Structure


End Class
