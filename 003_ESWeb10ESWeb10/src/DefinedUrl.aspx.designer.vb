Option Strict On
Option Explicit On


Partial Public Class DefinedUrl

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtRtClass 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents txtRtClass As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUrlName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents txtUrlName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtUrlPath 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents txtUrlPath As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''grd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents grd As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''txtUrlDes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents txtUrlDes As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cboIsView 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents cboIsView As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cboIsOpen 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents cboIsOpen As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''divRoles 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents divRoles As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdClear 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents cmdClear As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''hidRtClass 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidRtClass As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidsType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidsType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidLinkid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidLinkid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidDridCurPage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidDridCurPage As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidDridSortExp 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidDridSortExp As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidRoleIds 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidRoleIds As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidRoleNames 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidRoleNames As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidDeptIds 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidDeptIds As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidDeptNames 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidDeptNames As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidRoles 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidRoles As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidDepts 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidDepts As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidTmpClassId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents hidTmpClassId As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
