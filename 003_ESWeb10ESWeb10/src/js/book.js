// The form (workbook) page and its dialogs.
ES.book = { props: {} };
// Settings of the open book the page script fills in (saveUrl, readonly, taskName …).
ES.ActiveBook = {};
// Unsaved cell edits kept on the client until they are sent; the page sets bufferSize.
var dirtyBuffer = { bufferSize: 50, items: [] };
// Opens the save dialog of the book (preSave.aspx) over the form.
ES.ActiveBook.save = function () { if (ES.ActiveBook.saveUrl) ES.openDialog(ES.ActiveBook.saveUrl, '60%', '60%'); };
// Keeps a property of the open book that the server hands to the client (JSON text or a value).
function addActiveBookProp(name, value) {
    try { ES.book.props[name] = typeof value == 'string' ? ES.parse(value) : value; }
    catch (e) { ES.book.props[name] = value; }
}
ES.book.panels = function () {
    var a = [], d = document.getElementsByTagName('div');
    for (var i = 0; i < d.length; i++) if (/^Panel\d+$/.test(d[i].id)) a.push(d[i]);
    return a;
};
// Shows the sheet panel whose button number is btn and marks its sheet tab.
ES.book.show = function (btn) {
    var p = ES.book.panels(), no = '';
    for (var i = 0; i < p.length; i++) {
        var on = p[i].getAttribute('btn') == String(btn);
        p[i].style.display = on ? '' : 'none';
        if (on) no = p[i].id.substring(5);
    }
    if (ES.byId('txtCurBtn')) ES.byId('txtCurBtn').value = btn;
    if (ES.byId('txtCurSheet') && no !== '') ES.byId('txtCurSheet').value = no;
    var tr = ES.byId('trSheets');
    if (tr) for (var c = 0; c < tr.cells.length; c++) {
        var td = tr.cells[c], m = /clkSheet\((\d+)/.exec(td.getAttribute('onclick') || '');
        if (m) td.style.backgroundColor = m[1] == String(btn) ? 'white' : '#D4D0C8';
    }
};
// Starts the workbook page: shows the current sheet (or the first one) of the sheetCount sheets.
function WorkBook_init(sheetCount, curSheet) {
    var p = ES.book.panels();
    if (!p.length) return;
    var cur = p[0];
    for (var i = 0; i < p.length; i++) if (p[i].id == 'Panel' + curSheet) cur = p[i];
    ES.book.show(cur.getAttribute('btn'));
}
// A sheet tab was clicked.
function clkSheet(btn, maxNo) { ES.book.show(btn); }
// The sheet-tab arrows: 'begin', 'left', 'right', 'end'.
function clkSheetPos(pos, maxNo) {
    var cur = +(ES.byId('txtCurBtn') ? ES.byId('txtCurBtn').value : 0) || 0;
    var btns = [], p = ES.book.panels();
    for (var i = 0; i < p.length; i++) btns.push(+p[i].getAttribute('btn'));
    btns.sort(function (a, b) { return a - b; });
    if (!btns.length) return;
    var k = Math.max(0, btns.indexOf(cur));
    if (pos == 'begin') k = 0;
    else if (pos == 'end') k = btns.length - 1;
    else if (pos == 'left') k = Math.max(0, k - 1);
    else if (pos == 'right') k = Math.min(btns.length - 1, k + 1);
    ES.book.show(btns[k]);
}
// The form could not be opened: nothing of it is shown.
function openError() { var f = ES.byId('Form1'); if (f) f.style.display = 'none'; }
// Ticks (or clears, when all are ticked) every check box of the grid gridId.
function selectAll(gridId) {
    var g = ES.byId(gridId); if (!g) return;
    var c = g.getElementsByTagName('input'), all = true, i;
    for (i = 0; i < c.length; i++) if (c[i].type == 'checkbox' && !c[i].checked) all = false;
    for (i = 0; i < c.length; i++) if (c[i].type == 'checkbox') c[i].checked = !all;
}
// Follows the hyperlink of cell (r, c) of book kk through openLink.
function GotoLink(fld, r, c, kk) {
    window.open('../RequestUrl/openLink.aspx?k=' + encodeURIComponent(kk) + '&fld=' + encodeURIComponent(fld) + '&r=' + r + '&c=' + c, '_blank');
}
// Drags a chart image's box with the mouse.
ES.chart = {
    moveChart: function (e, box) {
        if (!box || !box.style) return;
        var x0 = e.clientX - box.offsetLeft, y0 = e.clientY - box.offsetTop;
        box.style.position = 'relative';
        document.onmousemove = function (ev) { box.style.left = (ev.clientX - x0) + 'px'; box.style.top = (ev.clientY - y0) + 'px'; return false; };
        document.onmouseup = function () { document.onmousemove = document.onmouseup = null; };
        return false;
    }
};
// Used where the browser lacks document.createStyleSheet: jQuery('<link …/>').appendTo('head').
if (!window.jQuery) window.jQuery = function (html) {
    var d = document.createElement('div'); d.innerHTML = html;
    var el = d.firstChild;
    return { appendTo: function (sel) { document.getElementsByTagName(sel)[0].appendChild(el); } };
};
// --- called by the save dialog (preSave.aspx) in its frame ---
ES.book.notifier = { hide: function () { var n = ES.byId('esNotifier'); if (n) n.style.display = 'none'; } };
function getNotifier() { return ES.book.notifier; }
// The save dialog is up: it is shown over the form.
function preSaveDialogIsShow() { var f = ES.byId('esDialog'); if (f) f.style.display = ''; }
// After saving: show msg, then go to newUrl (when given) or back to url.
function handleSaveResponse(url, msg, updId, newUrl) {
    ES.closeDialog();
    if (msg) { var d = document.createElement('div'); d.innerHTML = msg; alert(d.textContent || d.innerText); }
    window.location.href = newUrl || url;
}
// The save ends the form: back to the page that opened it.
function handleSaveOut() { ES.closeDialog(); history.back(); }
// After saving with printing: the form is opened again for printing, the rest as handleSaveResponse.
function OpenPrint(url, msg, updId, newUrl, popPrint, popMsg) {
    if (popPrint == '1') window.open(newUrl, '_blank');
    handleSaveResponse(url, popMsg == '1' ? msg : '', updId, popPrint == '1' ? '' : newUrl);
}
// The save dialog's user picker for one task: fills the hidden id field and the name box.
function popUp(idField, nameField, exceptCom, roles, depts, rtId) {
    var url = 'selUser1.aspx?ExceptCom=' + encodeURIComponent(exceptCom) + '&Roles=' + encodeURIComponent(roles) +
        '&Depts=' + encodeURIComponent(depts) + '&rtId=' + encodeURIComponent(rtId) +
        '&userIds=' + encodeURIComponent(ES.byId(idField).value) + '&userNames=' + encodeURIComponent(ES.byId(nameField).value);
    ES.pickTarget = { id: idField, name: nameField };
    window.open(url, 'selUser', 'width=600,height=450,resizable=yes');
    return false;
}
// selUser1 hands back the chosen users.
ES.setPicked = function (ids, names) {
    if (!ES.pickTarget) return;
    ES.byId(ES.pickTarget.id).value = ids;
    ES.byId(ES.pickTarget.name).value = names;
};
