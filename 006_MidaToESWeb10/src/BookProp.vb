''' <summary>
''' Holds one document's workflow and display settings as a serializable value: its identifiers, its
''' workflow-definition details, its permission and behaviour flags, and its rule strings. The
''' constructor takes the visibility flag and optionally three identifiers. It sets most other
''' string fields to empty strings and the flags to False. The two read-only properties report
''' whether RulesManul or RulesMenu is non-empty by checking its length, so they depend on those
''' fields having been set to a string first.
''' </summary>
<Serializable()> _
Public Structure BookProp
    Public Visible As Boolean
    Public RtId As String 'rtId=LongTextId % sheetid% 101sp11 
    Public RcId As String
    Public WiId As String
    Public Flag As String  '  TempWi(ItemFolder or TempSaveWi or Move(Queue) or DeliveWi) -> String  : Worktaskitem status
    Public fn As String '文件
    Public version As Long '版本
    Public wftId As Long '流程定义号
    Public wftName As String '流程模型名 :历史流程和已加载模型同名时,可采用该流程模型,即历史过程可采用相同图标.
    Public piId As String
    Public kk As String
    Public Para As String
    Public IsReadOnly As Boolean    'readonly-> visible  rights needed , data row not owned by user
    Public RtName As String '可在标题栏显示
    Public RtNo As String
    Public WiIsTempSaved As Boolean
    Public AepUrl As String
    Public IsNotice As Boolean
    Public IsLink As Boolean
    Public hasTransData As Boolean
    Public CanSaveTempWi As Boolean
    Public CanUntreadWi As Boolean 'OWN00020010726170139924   动态表单修改
    Public NoTempSave As Boolean
    Public IsNew As Boolean
    Public IsNewWi As Boolean
    Public ForbidCopy As Boolean
    Public LinkFlds As String
    Public QryOnly As Boolean
    Public TipDelay As Long
    Public canPrintCase As Boolean
    Public RulesManul As String
    Public RulesMenu As String
    Public BtnSaveCaption As String   '@Y8 control caption
    Public isFirst As Integer ' preload
    Public bLogoutAfterCommit As Boolean '提交后注销退出,其他子系统集成入口
    Public RCIsEqualMArrV As Boolean
    Public LockFormula As Boolean
    Public bSaveRetData As Boolean
    Public bWiIsReadOnly As Boolean
    ''' <summary>
    ''' Fields not assigned here keep the structure defaults: Nothing for strings, False for
    ''' Booleans and 0 for numbers. These include Para, RtName, RtNo, AepUrl, BtnSaveCaption,
    ''' TipDelay, isFirst, IsNewWi and ForbidCopy. A BookProp made without this constructor leaves
    ''' RulesManul and RulesMenu as Nothing.
    ''' </summary>
    Public Sub New(ByVal visible As Boolean, Optional ByVal rtId As String = "", Optional ByVal rcId As String = "", Optional ByVal wiId As String = "")
        Me.Visible = visible
        Me.RtId = rtId
        Me.RcId = rcId
        Me.WiId = wiId
        Me.Flag = ""
        Me.fn = ""        '文件
        Me.version = 0      '版本
        Me.wftId = 0      '流程定义号
        Me.wftName = ""        '流程模型名 :历史流程和已加载模型同名时,可采用该流程模型,即历史过程可采用相同图标.
        Me.piId = ""
        Me.kk = ""
        Me.IsReadOnly = False
        Me.IsNotice = False
        Me.IsLink = False
        Me.hasTransData = False
        Me.CanSaveTempWi = False
        Me.CanUntreadWi = False
        Me.canPrintCase = False
        Me.NoTempSave = False
        Me.IsNew = False
        Me.QryOnly = False
        Me.LinkFlds = ""
        Me.RulesManul = ""
        Me.RulesMenu = ""
        Me.bSaveRetData = False
        Me.bWiIsReadOnly = False

    End Sub
    ''' <summary>
    ''' Reads RulesManul.Length directly, so it throws if RulesManul is Nothing. Because the
    ''' constructor sets it to "", a freshly constructed value returns False.
    ''' </summary>
    Public ReadOnly Property hasRulesManual() As Boolean
        Get
            Return Me.RulesManul.Length > 0
        End Get
    End Property
    ''' <summary>
    ''' Follows the same rule for RulesMenu: it throws on Nothing, and returns False right after the
    ''' constructor.
    ''' </summary>
    Public ReadOnly Property hasRulesMenu() As Boolean
        Get
            Return Me.RulesMenu.Length > 0
        End Get
    End Property
End Structure
