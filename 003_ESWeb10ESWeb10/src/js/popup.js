// Pick-list, pick-tree and upload dialogs of a form cell. They hand the choice to the window that opened them.
var ESWeb = window.ESWeb || { res: {} };
ES.popup = { opts: {} };
ES.popup.owner = function () { return window.opener || (window.parent != window ? window.parent : null); };
// Hands the value to the opener (ES.cellPicked(fieldId, value)) and closes the dialog.
ES.popup.returnValue = function (v) {
    var o = ES.popup.owner();
    if (o && o.ES && o.ES.cellPicked) o.ES.cellPicked(ES.popup.opts.fieldId, v);
    doCancel();
};
// The pick tree's settings: leaf nodes only, multiple choice, tab style, fill type, most choices, cell field id.
function initTree(leafOnly, multiSel, tabStyle, fillType, maxSel, fieldId) {
    ES.popup.opts = { leafOnly: leafOnly, multiSel: multiSel, tabStyle: tabStyle, fillType: fillType, maxSel: maxSel, fieldId: fieldId };
}
ES.popup.nodeText = function (e) { var t = e.target || e.srcElement; return t && t.tagName == 'A' ? (t.textContent || t.innerText) : null; };
// A click on a node puts its text in the text box (added to it when several may be chosen).
function nodeClicked(e) {
    var v = ES.popup.nodeText(e); if (v == null) return;
    var tb = ES.byId('TextBox1'); if (!tb) return;
    if (ES.popup.opts.multiSel && tb.value) {
        var a = tb.value.split(','), i = a.indexOf(v);
        if (i >= 0) a.splice(i, 1); else if (!ES.popup.opts.maxSel || a.length < ES.popup.opts.maxSel) a.push(v);
        tb.value = a.join(',');
    } else tb.value = v;
    if (e.preventDefault) e.preventDefault();
}
// A double click chooses the node and closes the tree.
function nodeDblClicked(e) { nodeClicked(e); ES.popup.returnValue(ES.byId('TextBox1').value); }
// The pick list's grid: a click on a row chooses it (toggles it when several may be chosen).
function initDtGrid(gridId, tabStyle, multiSel) {
    var g = ES.byId(gridId); if (!g) return;
    ES.popup.opts.multiSel = multiSel;
    for (var r = 1; r < g.rows.length; r++) g.rows[r].onclick = function () {
        if (!multiSel) for (var k = 1; k < g.rows.length; k++) g.rows[k].sel = false;
        this.sel = !this.sel;
        for (var k = 1; k < g.rows.length; k++) g.rows[k].style.backgroundColor = g.rows[k].sel ? '#cde' : '';
    };
}
// Loads the picture of the clicked list cell (attribute picNo) and shows it in place of its link.
function GetImageAndShow(e) {
    var a = e.target || e.srcElement, td = a.parentNode;
    if (td.getAttribute('picLoaded') == '1') return false;
    ES.post('../RequestUrl/GetPicFile.aspx', { flag: 1, picNo: td.getAttribute('picNo') }, function (r) {
        if (!r.isOk) { alert(r.errMsg); return; }
        td.innerHTML = '<img alt="" />'; td.firstChild.src = r.src; td.setAttribute('picLoaded', '1');
    });
    if (e.preventDefault) e.preventDefault();
    return false;
}
// The upload's outcome: an error message, or the stored file's name, operation and display text for the cell.
function feedback(err, fileName, opType, display) {
    if (err) { alert(err); return; }
    var o = ES.popup.owner();
    if (o && o.ES && o.ES.fileUploaded) o.ES.fileUploaded(fileName, opType, display);
    doCancel();
}
// Stops the upload dialog.
function cancelUpload() { doCancel(); }
