Option Strict On
Option Explicit On


Partial Public Class ShowRt

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtTname 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents txtTname As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTiD 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents txtTiD As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''tvTreeView 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents tvTreeView As Global.Microsoft.Web.UI.WebControls.TreeView
End Class
