Partial Public Class styledesign

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''TabTitle0 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TabTitle0 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''btn_title 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn_title As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TabTitle1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TabTitle1 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tbn_clumn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents tbn_clumn As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TabTitle2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TabTitle2 As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''btn_yuanshi 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn_yuanshi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''tb_left 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents tb_left As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''Tabs0 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Tabs0 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''aa 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents aa As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''txt_titbgcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_titbgcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_bgcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_bgcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_titfontcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_titfontcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_fontcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_fontcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cbo_fontname 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents cbo_fontname As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cbo_fontsize 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents cbo_fontsize As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rdo_boldYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_boldYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_boldNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_boldNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_ItalicYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_ItalicYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_ItalicNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_ItalicNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_OverlineYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_OverlineYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_OverlineNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_OverlineNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_UnderlineYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_UnderlineYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_UnderlineNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_UnderlineNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_StrikeoutYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_StrikeoutYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_StrikeoutNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_StrikeoutNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''txt_height 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_height As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rdo_Center 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_Center As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_Left 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_Left As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''Tabs1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Tabs1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txt_colbgcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_colbgcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_hbgcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_hbgcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_colfontcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_colfontcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_hfontcolor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_hfontcolor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cbo_hfontname 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents cbo_hfontname As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cbo_hfontsize 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents cbo_hfontsize As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rdo_HBoldYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HBoldYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HBoldNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HBoldNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HItalicYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HItalicYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HItalicNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HItalicNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HOverlineYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HOverlineYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HOverlineNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HOverlineNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HUnderlineYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HUnderlineYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HUnderlineNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HUnderlineNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HStrikeoutYes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HStrikeoutYes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HStrikeoutNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HStrikeoutNo As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''txt_Hheight 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_Hheight As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rdo_HCenter 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HCenter As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_HLeft 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_HLeft As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_yes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_yes As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_no 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_no As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''pnl_turn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_turn As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnl_turn3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_turn3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txt_jx1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_jx1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_jxtb1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_jxtb1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pnl_turn2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_turn2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnl_turn4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_turn4 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txt_jx2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_jx2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_jxtb2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_jxtb2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pnl_sel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_sel As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnl_sel3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_sel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txt_sel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_sel1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Textbox2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Textbox2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''pnl_sel2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_sel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''pnl_sel4 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pnl_sel4 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''txt_sel2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_sel2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Textbox3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Textbox3 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rdo_tbzh 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_tbzh As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rdo_tbgd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents rdo_tbgd As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''txt_rowmax 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_rowmax As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Tabs2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Tabs2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''td_huifu 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td_huifu As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''btn_huifu 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn_huifu As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''td_save 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td_save As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''btn_save 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn_save As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''td_ll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td_ll As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''btn_ll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn_ll As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''message 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents message As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td_db 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td_db As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''panelMain 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents panelMain As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''dbgrid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dbgrid1 As Global.System.Web.UI.WebControls.DataGrid
End Class
