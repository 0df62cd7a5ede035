Option Strict On
Option Explicit On


Partial Public Class FileUpload

    '''<summary>
    '''UploadForm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UploadForm As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''File1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents File1 As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''hidUrl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidUrl As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''ExtraParas control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ExtraParas As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidFldId control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidFldId As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''OpType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents OpType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
