''' <summary>
''' 文件xml格式标准
''' </summary>
Public Class sheet
    ''' <summary>
    ''' 工作表名称
    ''' </summary>
    Public Const name As String = "name"

    ''' <summary>
    ''' Constants are copied into compiled callers at build time, so changing any value here needs
    ''' every referencing assembly rebuilt.
    ''' </summary>
    Public Const no As String = "no"

    Public Const index As String = "index"

    Public Const isHide As String = "isHide"

    ''' <summary>
    ''' 行数
    ''' </summary>
    Public Const rows As String = "rows"

    ''' <summary>
    ''' 列数
    ''' </summary>
    Public Const cols As String = "cols"

    Public Const DisplayHeader As String = "DisplayHeader"

    Public Const DisplayGridline As String = "DisplayGridline"

    ''' <summary>
    ''' 已加载的行号(从起始行号到结束行号)
    ''' </summary>
    Public Const rowsLoaded As String = "rowsLoaded"

    ''' <summary>
    ''' 行高数组
    ''' </summary>
    Public Const RowHeight As String = "RowHeight"

    ''' <summary>
    ''' 列宽数组
    ''' </summary>
    Public Const ColWidth As String = "ColWidth"

    ''' <summary>
    ''' 相对于横向MaxR2最大的合并区域第一行
    ''' </summary>
    ''' <remarks>相对于横向最大的合并区域第一行</remarks>
    Public Const RngMergedColMinR1 As String = "RngMergedMinR1"

    ''' <summary>
    ''' 相对于横向MaxR1最大的合并区域最后一行
    ''' </summary>
    Public Const RngMergedColMaxR2 As String = "RngMergedMaxR2"

    ''' <summary>
    ''' 相对于纵向MaxC2最大的合并区域第一列
    ''' </summary>
    Public Const RngMergedRowMinC1 As String = "RngMergedMinC1"

    ''' <summary>
    ''' 相对于纵向MaxC1最大的合并区域最后一列
    ''' </summary>
    Public Const RngMergedRowMaxC2 As String = "RngMergedMaxC2"

    ''' <summary>
    ''' These four RngPrams names are written as given, whereas the RngMerged constants above map to
    ''' shorter names such as RngMergedMinR1, so match raw XML against the values, not the member
    ''' names.
    ''' </summary>
    Public Const RngPramsR1 As String = "RngPramsR1"

    Public Const RngPramsC1 As String = "RngPramsC1"

    Public Const RngPramsR2 As String = "RngPramsR2"

    Public Const RngPramsC2 As String = "RngPramsC2"
End Class
''' <summary>
''' !显示属性dv & !取值属性v
''' </summary>
Public Class cell
    ''' <summary>
    ''' width, css, v and txt are not in moAtts; neither are sOld, auto, mr and mc.
    ''' </summary>
    Public Const width As String = "width"

    Public Const css As String = "css"

    Public Const v As String = "v"

    Public Const txt As String = "txt"

    Public Const rowSpan As String = "rowSpan"

    Public Const colSpan As String = "colSpan"

    ''' <summary>
    ''' 样式
    ''' </summary>
    Public Const s As String = "s"

    ''' <summary>
    ''' 已加载的样式
    ''' </summary>
    Public Const sOld As String = "sOld"

    ''' <summary>
    ''' 数字样式
    ''' </summary>
    Public Const sn As String = "sn"

    ''' <summary>
    ''' 相关单表Id
    ''' </summary>
    Public Const mia As String = "mia"

    ''' <summary>
    ''' 相关单表主键
    ''' </summary>
    Public Const fid As String = "fid"

    ''' <summary>
    ''' 元素类型
    ''' </summary>
    Public Const e As String = "e"

    ''' <summary>
    ''' 边框
    ''' </summary>
    Public Const bt As String = "bt"

    ''' <summary>
    ''' 样式
    ''' </summary>
    Public Const st As String = "st"

    ''' <summary>
    ''' 链接地址
    ''' </summary>
    Public Const link As String = "link"

    Public Const src As String = "src"

    ''' <summary>
    ''' 自动计算标志
    ''' </summary>
    Public Const auto As String = "auto"

    ''' <summary>
    ''' 合并了的行数数
    ''' </summary>
    Public Const mergedR As String = "mr"

    ''' <summary>
    ''' 合并了的列数
    ''' </summary>
    Public Const mergedC As String = "mc"

    ''' <summary>
    ''' 数据验证类型
    ''' </summary>
    Public Const dvt As String = "dvt"

    ''' <summary>
    ''' 数据验证选择项
    ''' </summary>
    Public Const dvsi As String = "dvsi"

    ''' <summary>
    ''' Grouped with dvt and dvsi; all four data-validation names are in moAtts.
    ''' </summary>
    Public Const dvit As String = "dvit"

    Public Const dvim As String = "dvim"

    ''' <summary>
    ''' 获取文字的输入模式
    ''' </summary>
    Public Const ime As String = "ime"

    ''' <summary>
    ''' Built from the constants above, so it follows their values. Shared and not ReadOnly, so
    ''' reassigning it or changing an element affects every user in the AppDomain.
    ''' </summary>
    Public Shared moAtts() As String = {rowSpan, colSpan, s, sn, mia, fid, e, bt, st, link, src, dvt, dvsi, dvit, dvim, ime}
End Class
