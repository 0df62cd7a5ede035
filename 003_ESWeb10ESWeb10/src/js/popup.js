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
// Scratch's tree (nested lists) gets its clicks here: a click on a node opens or closes its branch.
function initTree(leafOnly, multiSel, tabStyle, fillType, maxSel, fieldId) {
    ES.popup.opts = { leafOnly: leafOnly, multiSel: multiSel, tabStyle: tabStyle, fillType: fillType, maxSel: maxSel, fieldId: fieldId };
    var t = ES.byId('tvTreeView');
    if (t && !t.onclick) {
        t.onclick = function (e) {
            var ul = e.target.nextElementSibling;
            if (ul && ul.tagName == 'UL') ul.style.display = ul.style.display == 'none' ? '' : 'none';
            nodeClicked(e);
        };
        t.ondblclick = nodeDblClicked;
    }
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
// The pick list's grid: a click on a row (or its check box) chooses it, toggles it when several
// may be chosen; chkAll chooses all; OK hands the chosen rows back.
function initDtGrid(gridId, tabStyle, multiSel) {
    var g = ES.byId(gridId), all = ES.byId('chkAll'); if (!g) return;
    ES.popup.opts.multiSel = multiSel;
    var mark = function () {
        for (var k = 1; k < g.rows.length; k++) {
            var b = g.rows[k].cells[0].getElementsByTagName('input')[0];
            g.rows[k].style.backgroundColor = g.rows[k].sel ? '#cde' : '';
            if (b) b.checked = !!g.rows[k].sel;
        }
    };
    for (var r = 1; r < g.rows.length; r++) g.rows[r].onclick = function () {
        if (!multiSel) for (var k = 1; k < g.rows.length; k++) if (g.rows[k] != this) g.rows[k].sel = false;
        this.sel = !this.sel;
        mark();
    };
    if (all) all.onclick = function () { for (var k = 1; k < g.rows.length; k++) g.rows[k].sel = all.checked; mark(); };
    ES.byId('btnOk').onclick = function () { ES.popup.listOk(g, tabStyle); };
}
// The pick list's OK: the chosen rows' columns (fmColInGrid) go to the cells maFillFld names; a
// single cell (miTabNum 0) takes them comma-joined, a table one row each (one column each when
// it grows by columns, tabStyle 2), and the rows it lacks are added.
ES.popup.listOk = function (g, tabStyle) {
    var rows = [], fills = [], k;
    for (k = 1; k < g.rows.length; k++) if (g.rows[k].sel) rows.push(g.rows[k]);
    if (!rows.length) { alert(ESWeb.res['00425']); return; }
    maFillFld.forEach(function (f) {
        var v = rows.map(function (row) { return row.cells[f.fmColInGrid].textContent; });
        if (!miTabNum) fills.push({ t: f.t, r: f.r, c: f.c, v: v.join(',') });
        else for (k = 0; k < v.length; k++) fills.push({ t: f.t, r: f.r + (tabStyle == 2 ? 0 : k), c: f.c + (tabStyle == 2 ? k : 0), v: v[k] });
    });
    var o = ES.popup.owner();
    if (o && o.ES && o.ES.listPicked) o.ES.listPicked(fills, miTabNum ? rows.length : 1, miTabNum ? Math.max(0, rows.length - miTabNum) : 0, fillFlds);
    doCancel();
};
// The pick list's Search opens the condition window (dataFilter.aspx) of the list shown; its OK
// (ES.filterSet) posts Search, which lists the rows that meet the conditions.
ES.popup.search = function () {
    if (ES.popup.filtered) return true;
    window.open('dataFilter.aspx?tbName=' + encodeURIComponent(m_sTName), 'dataFilter', 'width=600,height=400,resizable=yes');
    return false;
};
ES.filterSet = function () { ES.popup.filtered = true; ES.byId('btnSearch').click(); };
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
// The upload dialog's Upload: the cell's number and place, field and operation come from the form.
ES.popup.upload = function () {
    var a = ES.popup.owner().ES.book.uploadArgs;
    ES.byId('ExtraParas').value = a.extra;
    ES.byId('hidFldId').value = a.fid;
    ES.byId('OpType').value = a.op;
    ES.byId('UploadForm').submit();
};
// Stops the upload dialog.
function cancelUpload() { doCancel(); }
