Option Strict On
Option Explicit On

Partial Public Class Main1

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''trEditorBar 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents trEditorBar As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''btnInsertRow 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btnInsertRow As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''btnInsertCol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btnInsertCol As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''btnDelRow 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btnDelRow As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''btnDelCol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btnDelCol As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''divAppToolBar 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents divAppToolBar As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''PanelTotal 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents PanelTotal As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''trSheetsPos 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents trSheetsPos As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''trSheets 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents trSheets As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''divRules 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents divRules As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''GridRules 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents GridRules As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtCurSheet 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCurSheet As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''txtCurBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCurBtn As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCurR 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidCurR As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCurC 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidCurC As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidNumIns 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidNumIns As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidNumDel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidNumDel As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidInputVars 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidInputVars As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidInputs 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidInputs As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidSelRules 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidSelRules As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCssFile1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidCssFile1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCssFile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidCssFile As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidClickedBtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents hidClickedBtnSave As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
