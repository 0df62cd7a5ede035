<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.styledesign" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Style</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<table><tr><td id="TabTitle0" runat="server"></td></tr></table>
<asp:Button ID="btn_title" runat="server" Text="Title" />
<table><tr><td id="TabTitle1" runat="server"></td></tr></table>
<asp:Button ID="tbn_clumn" runat="server" Text="Columns" />
<table><tr><td id="TabTitle2" runat="server"></td></tr></table>
<asp:Button ID="btn_yuanshi" runat="server" Text="Original" />
<table id="tb_left" runat="server"><tr><td></td></tr></table>
<div id="Tabs0" runat="server"></div>
<table><tr><td id="aa" runat="server"></td></tr></table>
<br />Header: background <asp:TextBox ID="txt_titbgcolor" runat="server" />
<asp:TextBox ID="txt_bgcolor" runat="server" />
text colour <asp:TextBox ID="txt_titfontcolor" runat="server" />
<asp:TextBox ID="txt_fontcolor" runat="server" />
font <asp:DropDownList ID="cbo_fontname" runat="server" />
<asp:DropDownList ID="cbo_fontsize" runat="server"><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>20</asp:ListItem></asp:DropDownList>
<br />bold <input type="radio" id="rdo_boldYes" name="rdo_bold" runat="server" />yes
<input type="radio" id="rdo_boldNo" name="rdo_bold" runat="server" />no
italic <input type="radio" id="rdo_ItalicYes" name="rdo_Italic" runat="server" />yes
<input type="radio" id="rdo_ItalicNo" name="rdo_Italic" runat="server" />no
overline <input type="radio" id="rdo_OverlineYes" name="rdo_Overline" runat="server" />yes
<input type="radio" id="rdo_OverlineNo" name="rdo_Overline" runat="server" />no
underline <input type="radio" id="rdo_UnderlineYes" name="rdo_Underline" runat="server" />yes
<input type="radio" id="rdo_UnderlineNo" name="rdo_Underline" runat="server" />no
strikeout <input type="radio" id="rdo_StrikeoutYes" name="rdo_Strikeout" runat="server" />yes
<input type="radio" id="rdo_StrikeoutNo" name="rdo_Strikeout" runat="server" />no
height <asp:TextBox ID="txt_height" runat="server" />
<input type="radio" id="rdo_Center" name="align" runat="server" />centred
<input type="radio" id="rdo_Left" name="align" runat="server" />left
<div id="Tabs1" runat="server"></div>
<br />Rows: background <asp:TextBox ID="txt_colbgcolor" runat="server" />
<asp:TextBox ID="txt_hbgcolor" runat="server" />
text colour <asp:TextBox ID="txt_colfontcolor" runat="server" />
<asp:TextBox ID="txt_hfontcolor" runat="server" />
font <asp:DropDownList ID="cbo_hfontname" runat="server" />
<asp:DropDownList ID="cbo_hfontsize" runat="server"><asp:ListItem>9</asp:ListItem><asp:ListItem>10</asp:ListItem><asp:ListItem>11</asp:ListItem><asp:ListItem>12</asp:ListItem><asp:ListItem>14</asp:ListItem><asp:ListItem>16</asp:ListItem><asp:ListItem>18</asp:ListItem><asp:ListItem>20</asp:ListItem></asp:DropDownList>
<br />bold <input type="radio" id="rdo_HBoldYes" name="rdo_HBold" runat="server" />yes
<input type="radio" id="rdo_HBoldNo" name="rdo_HBold" runat="server" />no
italic <input type="radio" id="rdo_HItalicYes" name="rdo_HItalic" runat="server" />yes
<input type="radio" id="rdo_HItalicNo" name="rdo_HItalic" runat="server" />no
overline <input type="radio" id="rdo_HOverlineYes" name="rdo_HOverline" runat="server" />yes
<input type="radio" id="rdo_HOverlineNo" name="rdo_HOverline" runat="server" />no
underline <input type="radio" id="rdo_HUnderlineYes" name="rdo_HUnderline" runat="server" />yes
<input type="radio" id="rdo_HUnderlineNo" name="rdo_HUnderline" runat="server" />no
strikeout <input type="radio" id="rdo_HStrikeoutYes" name="rdo_HStrikeout" runat="server" />yes
<input type="radio" id="rdo_HStrikeoutNo" name="rdo_HStrikeout" runat="server" />no
height <asp:TextBox ID="txt_Hheight" runat="server" />
<input type="radio" id="rdo_HCenter" name="halign" runat="server" />centred
<input type="radio" id="rdo_HLeft" name="halign" runat="server" />left
<br /><input type="radio" id="rdo_yes" name="rdo_" runat="server" />alternating row colours
<input type="radio" id="rdo_no" name="rdo_" runat="server" />selected and hovered row colours
<asp:Panel ID="pnl_turn" runat="server">Even rows</asp:Panel>
<asp:Panel ID="pnl_turn3" runat="server"></asp:Panel>
<asp:TextBox ID="txt_jx1" runat="server" />
<asp:TextBox ID="txt_jxtb1" runat="server" />
<asp:Panel ID="pnl_turn2" runat="server">Odd rows</asp:Panel>
<asp:Panel ID="pnl_turn4" runat="server"></asp:Panel>
<asp:TextBox ID="txt_jx2" runat="server" />
<asp:TextBox ID="txt_jxtb2" runat="server" />
<asp:Panel ID="pnl_sel" runat="server">Selected row</asp:Panel>
<asp:Panel ID="pnl_sel3" runat="server"></asp:Panel>
<asp:TextBox ID="txt_sel1" runat="server" />
<asp:TextBox ID="Textbox2" runat="server" />
<asp:Panel ID="pnl_sel2" runat="server">Row under the mouse</asp:Panel>
<asp:Panel ID="pnl_sel4" runat="server"></asp:Panel>
<asp:TextBox ID="txt_sel2" runat="server" />
<asp:TextBox ID="Textbox3" runat="server" />
<br />Width: <input type="radio" id="rdo_tbzh" name="tb" runat="server" />whole page
<input type="radio" id="rdo_tbgd" name="tb" runat="server" />fitted to the text
rows per page <asp:TextBox ID="txt_rowmax" runat="server" />
<div id="Tabs2" runat="server"></div>
<table><tr><td id="td_huifu" runat="server"></td></tr></table>
<asp:Button ID="btn_huifu" runat="server" Text="Restore" />
<table><tr><td id="td_save" runat="server"></td></tr></table>
<asp:Button ID="btn_save" runat="server" Text="Save" />
<table><tr><td id="td_ll" runat="server"></td></tr></table>
<asp:Button ID="btn_ll" runat="server" Text="Preview" />
<table><tr><td id="message" runat="server"></td></tr></table>
<table><tr><td id="td_db" runat="server"></td></tr></table>
<asp:Panel ID="panelMain" runat="server"></asp:Panel>
<asp:DataGrid ID="dbgrid1" runat="server" AutoGenerateColumns="true" />
</form>
</body>
</html>
