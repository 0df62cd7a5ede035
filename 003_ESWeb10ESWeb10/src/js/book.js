// The form (workbook) page and its dialogs.
ES.book = { props: {} };
// Settings of the open book the page script fills in (saveUrl, readonly, taskName …).
ES.ActiveBook = {};
// Unsaved cell edits kept on the client until they are sent; the page sets bufferSize.
var dirtyBuffer = { bufferSize: 50, items: [] };
// Checks the book, then opens its save dialog (preSave.aspx) over the form.
ES.ActiveBook.save = function () { ES.book.save(''); };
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
    ES.book.init();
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
// Follows the hyperlink of cell (r, c) of book kk through openLink, which takes the unsent changes (v).
function GotoLink(fld, r, c, kk) {
    window.open('../RequestUrl/openLink.aspx?k=' + encodeURIComponent(kk) + '&fld=' + encodeURIComponent(fld) + '&r=' + r + '&c=' + c +
        '&v=' + encodeURIComponent(JSON.stringify(dirtyBuffer.items)), '_blank');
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
// After saving: show msg, then go to newUrl (when given) or back to url, both relative to the form.
function handleSaveResponse(url, msg, updId, newUrl) {
    ES.closeDialog();
    if (msg) { var d = document.createElement('div'); d.innerHTML = msg; alert(d.textContent || d.innerText); }
    window.location.href = new URL(newUrl || url, window.location.href).href;
}
// The save ends the form: back to the page that opened it.
function handleSaveOut() { ES.closeDialog(); history.back(); }
// After saving with printing: the form is opened again for printing, the rest as handleSaveResponse.
function OpenPrint(url, msg, updId, newUrl, popPrint, popMsg) {
    if (popPrint == '1') window.open(newUrl, '_blank');
    handleSaveResponse(url, popMsg == '1' ? msg : '', updId, popPrint == '1' ? '' : newUrl);
}
// The save dialog's user picker for one task: fills the hidden id field and the name box.
function popUp(idField, nameField, exceptCom, roles, depts, rtId, assignedUsers) {
    var url = 'selUser1.aspx?ExceptCom=' + encodeURIComponent(exceptCom) + '&Roles=' + encodeURIComponent(roles) +
        '&Depts=' + encodeURIComponent(depts) + '&rtId=' + encodeURIComponent(rtId) + '&AssignedUsers=' + encodeURIComponent(assignedUsers) +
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
// --- editing the book: cells as Main1 writes them (x row, y column, v value, s edit style, fid
// field, sn standard "name,field id", auto, bt base type, e in a table that grows) ---
ES.book.kk = function () { return window.sKK || ES.byId('hidCssFile').value; };
ES.book.url = function (page) { return '../RequestUrl/' + page + '.aspx?k=' + encodeURIComponent(ES.book.kk()); };
// The cell at row r, column c of sheet t, and the place {t, r, c} of a cell.
ES.book.cell = function (t, r, c) {
    var g = ES.byId('Grid' + t);
    return g ? g.querySelector('td[x="' + r + '"][y="' + c + '"]') : null;
};
ES.book.at = function (td) {
    for (var g = td; !/^Grid\d+$/.test(g.id || ''); g = g.parentNode);
    return { t: +g.id.substring(4), r: +td.getAttribute('x'), c: +td.getAttribute('y') };
};
ES.book.editable = function (td) { return !ES.ActiveBook.readonly && td.hasAttribute('fid') && +td.getAttribute('s') >= 0; };
ES.book.text = function (html) { var d = document.createElement('div'); d.innerHTML = html; return d.textContent; };
// Shows a message of the server (HTML) above the form until it is clicked.
ES.book.msg = function (html) {
    var d = ES.byId('esMsg') || document.createElement('div');
    d.id = 'esMsg'; d.className = 'esMsg'; d.innerHTML = html;
    d.onclick = function () { d.parentNode.removeChild(d); };
    document.body.insertBefore(d, document.body.firstChild);
};
ES.book.ok = function (r) { if (r.isOk === false) ES.book.msg(r.errMsg || 'error'); return r.isOk !== false; };
// Posts fields and the unsent changes (data) to an endpoint of the book; cb(reply).
ES.book.call = function (page, fields, cb) {
    var sent = dirtyBuffer.items.slice();
    fields.data = JSON.stringify(sent);
    ES.post(ES.book.url(page), fields, function (r) {
        dirtyBuffer.items = dirtyBuffer.items.filter(function (x) { return sent.indexOf(x) < 0; });
        cb(r);
    });
};
// Sends the unsent changes (common.aspx flush), then cb.
ES.book.flush = function (cb) {
    if (!dirtyBuffer.items.length) { if (cb) cb(); return; }
    ES.book.call('common', { opType: 'flush' }, function (r) { if (ES.book.ok(r) && cb) cb(); });
};
// Shows the book again from the server's copy (Main1's postback), as after it grew.
ES.book.reload = function () { ES.book.flush(function () { __doPostBack('', ''); }); };
// Keeps the change of a cell (its value, the text it shows) for the next request; a full buffer
// is sent at once.
ES.book.dirty = function (td, txt) {
    var p = ES.book.at(td), it = dirtyBuffer.items;
    for (var i = 0; i < it.length; i++) if (it[i].t == p.t && it[i].r == p.r && it[i].c == p.c) it.splice(i--, 1);
    p.v = td.getAttribute('v');
    p.txt = txt;
    if (td.getAttribute('src')) p.src = td.getAttribute('src');
    it.push(p);
    if (it.length >= dirtyBuffer.bufferSize) ES.book.flush();
};
// Shows value v as txt in a cell (a picture or file of src in a picture or file cell); a cell the
// page shows hidden (s -3 and below) keeps v and shows nothing.
ES.book.showValue = function (td, v, txt, src) {
    var bt = td.getAttribute('bt'), a = td.getElementsByTagName('a')[0], d = td.getElementsByTagName('div')[0];
    td.setAttribute('v', v);
    if (+td.getAttribute('s') <= -3) return;
    if (txt == null) txt = v;
    if (bt != '6' && bt != '7') { (a || d || td).textContent = txt; return; }
    if (src) td.setAttribute('src', src);
    var h = td.clientHeight - 8;
    td.innerHTML = '';
    if (v === '' || !td.getAttribute('src')) return;
    var el = document.createElement(bt == '6' ? 'img' : 'a');
    if (bt == '6') { el.src = td.getAttribute('src'); el.style.height = Math.max(h, 16) + 'px'; el.className = 'esPic'; }
    else { el.href = td.getAttribute('src'); el.target = '_blank'; el.textContent = txt; }
    el.onmouseenter = function (e) { createMenu(e, bt == '6' ? 1 : 0); };
    td.appendChild(el);
};
ES.book.mark = function (td, err) { td.classList.toggle('esErr', !!err); td.title = err || ''; };
// Takes an endpoint's answer into the page: the cells it changed (res: value, text, edit style,
// format class xl, check re/em), the case's drop-down lists (ops), the charts drawn again; a book
// that grew (expand) is shown again.
ES.book.apply = function (r) {
    if (r.expand) { ES.book.reload(); return; }
    if (r.ops) window.ops = r.ops;
    var res = r.res || [], ch = r.charts || [], i;
    for (i = 0; i < res.length; i++) {
        var x = res[i], td = ES.book.cell(x.t, x.r, x.c);
        if (!td) continue;
        if (x.s != null) td.setAttribute('s', x.s);
        if (x.sn != null) td.setAttribute('sn', x.sn);
        if (x.v != null) ES.book.showValue(td, x.v, x.txt, x.src);
        if (x.xl != null) {
            if (td.getAttribute('xl')) td.classList.remove(td.getAttribute('xl'));
            if (x.xl) td.classList.add(x.xl);
            td.setAttribute('xl', x.xl);
        }
        if (x.re != null) ES.book.mark(td, x.re ? '' : x.em);
        if (x.re === false) alert((x.et ? x.et + ': ' : '') + x.em);
    }
    for (i = 0; i < ch.length; i++) ES.chart.redraw(ES.byId(ch[i]));
};
// A cell now holds v: the change is kept and, where its auto asks (1 formulas, 2 its rules,
// 4 charts, 8 formats, and 16 when it has a data check, dvt), recalculated by requestCal.
ES.book.change = function (td, v, txt, src) {
    ES.book.showValue(td, v, txt, src);
    ES.book.mark(td, '');
    ES.book.dirty(td, txt == null ? v : txt);
    var auto = (+td.getAttribute('auto') || 0) | (td.hasAttribute('dvt') ? 16 : 0);
    if (auto) ES.book.cal(td, auto, 'first');
};
// requestCal; when the cell's rules made the book grow, they run on (useBy second) and the book
// is shown again.
ES.book.cal = function (td, auto, useBy) {
    var p = ES.book.at(td);
    ES.book.call('requestCal', { t: p.t, r: p.r, c: p.c, auto: auto, useBy: useBy }, function (r) {
        if (!ES.book.ok(r)) return;
        if (r.expand && useBy == 'first') ES.book.cal(td, auto, 'second');
        else if (useBy == 'second') ES.book.reload();
        else ES.book.apply(r);
    });
};
// The current cell (hidCurR, hidCurC for Main1's row and column buttons).
ES.book.select = function (td) {
    if (ES.book.cur) ES.book.cur.classList.remove('esCur');
    ES.book.cur = td;
    td.classList.add('esCur');
    ES.byId('hidCurR').value = td.getAttribute('x');
    ES.byId('hidCurC').value = td.getAttribute('y');
};
ES.book.clicked = function (e) {
    for (var td = e.target; td && td.tagName != 'TD'; td = td.parentNode)
        if (/^(A|INPUT|SELECT)$/.test(td.tagName)) return;
    if (!td || !td.hasAttribute('x')) return;
    ES.book.select(td);
    if (ES.book.editable(td)) ES.book.edit(td);
};
// Edits a cell after its kind: a picture or file is uploaded, a drop-down offers the case's list
// (ops), a tree (s 2) or list (s 3) is picked, a standard given per cell (s 4) is asked for
// first (getStdInfo); else a text box.
ES.book.edit = function (td) {
    var s = +td.getAttribute('s'), bt = td.getAttribute('bt');
    if (bt == '6' || bt == '7') ES.book.upload(td);
    else if (s == 1) ES.book.inplace(td, document.createElement('select'));
    else if (s == 2 || s == 3) ES.book.pick(td, s, td.getAttribute('sn') || '', false);
    else if (s == 4) ES.book.stdInfo(td);
    else ES.book.inplace(td, document.createElement('input'));
};
// An editor in the cell: Enter or Tab keeps the value and goes to the next cell of the sheet's
// cell map (Shift: the previous one), Escape leaves the value as it was.
ES.book.inplace = function (td, box) {
    var old = td.getAttribute('v') || '', keep = Array.prototype.slice.call(td.childNodes), done = false;
    if (box.tagName == 'SELECT') {
        var a = [''].concat((window.ops || {})[td.getAttribute('sn')] || []);
        for (var i = 0; i < a.length; i++) box.options.add(new Option(a[i], a[i], false, a[i] == old));
    }
    box.className = 'esEditor';
    box.value = old;
    td.innerHTML = '';
    td.appendChild(box);
    box.focus();
    var end = function (ok, dir) {
        if (done) return;
        done = true;
        td.removeChild(box);
        for (var i = 0; i < keep.length; i++) td.appendChild(keep[i]);
        if (ok && box.value != old) ES.book.change(td, box.value);
        if (dir) ES.book.move(td, dir);
    };
    box.onblur = function () { end(true); };
    box.onchange = function () { if (box.tagName == 'SELECT') end(true); };
    box.onkeydown = function (e) {
        if (e.key == 'Escape') end(false);
        else if (e.key == 'Enter' || e.key == 'Tab') { e.preventDefault(); end(true, e.shiftKey ? 'p' : 'n'); }
    };
};
ES.book.move = function (td, dir) {
    var p = ES.book.at(td), m = ES.book.props['cellMap' + p.t], e = m && m[p.r + ':' + p.c];
    var q = e ? e[dir].split(':') : [], next = e && ES.book.cell(p.t, q[0], q[1]);
    if (!next) return;
    ES.book.select(next);
    if (+next.getAttribute('s') == 0 && !/^[67]$/.test(next.getAttribute('bt'))) ES.book.inplace(next, document.createElement('input'));
};
// Opens the pick list (s 3) or tree (s 2; Scratch for a standard given per cell) of a cell;
// the standard's parameters are the cells treeSpec names.
ES.book.pick = function (td, s, sn, perCell) {
    var p = ES.book.at(td), spec = (ES.book.props.treeSpec || {})[sn], name = sn.substring(0, sn.lastIndexOf(','));
    var q = '?k=' + encodeURIComponent(ES.book.kk()) + '&t=' + p.t + '&r=' + p.r + '&c=' + p.c + '&id=' + encodeURIComponent(td.getAttribute('fid')) +
        '&paras=' + encodeURIComponent(spec ? spec[1] : '');
    ES.book.picking = td;
    ES.book.flush(function () {
        if (s == 3) ES.openDialog('popupList.aspx' + q + '&name=' + encodeURIComponent(name));
        else ES.openDialog((perCell ? 'Scratch.aspx' : 'popupTree.aspx') + q + '&treeName=' + encodeURIComponent(name) +
            '&value=' + encodeURIComponent(td.getAttribute('v') || ''), '40%', '70%');
    });
};
ES.book.stdInfo = function (td) {
    var p = ES.book.at(td);
    ES.book.call('getStdInfo', { fid: td.getAttribute('fid'), t: p.t, r: p.r, c: p.c }, function (r) {
        if (!ES.book.ok(r)) return;
        if (r.s == 2 || r.s == 3) ES.book.pick(td, r.s, r.sn, true);
        else ES.book.inplace(td, document.createElement('input'));
    });
};
// The pick tree's choice for the cell that opened it.
ES.cellPicked = function (fieldId, v) {
    var td = ES.book.picking;
    if (td && td.getAttribute('fid') == fieldId) ES.book.change(td, v);
};
// The pick list's choice: the cells to fill ({t, r, c, v}), the rows filled, and the rows the
// table lacks for them, which expendForm adds (running the rules of the fields flds) before the
// book is shown again.
ES.listPicked = function (fills, rows, add, flds) {
    var td = ES.book.picking, p = ES.book.at(td), i;
    if (add > 0) {
        ES.book.flush(function () {
            ES.post(ES.book.url('expendForm'), { cs: p.t, cr: p.r, cc: p.c, num: add, fillnum: rows, flds: flds, data: JSON.stringify(fills) },
                function (r) { if (ES.book.ok(r)) ES.book.reload(); });
        });
        return;
    }
    for (i = 0; i < fills.length; i++) {
        var c = ES.book.cell(fills[i].t, fills[i].r, fills[i].c);
        if (c) ES.book.change(c, fills[i].v);
    }
};
// Uploads a picture (bt 6) or file (bt 7) into a cell through FileUpload, under a new number.
ES.book.upload = function (td) {
    var p = ES.book.at(td);
    ES.book.picking = td;
    ES.book.uploadArgs = { extra: 'p' + new Date().getTime() + '|' + p.t + '-' + p.r + '-' + p.c, fid: td.getAttribute('fid'),
        op: td.getAttribute('bt') == '6' ? 'InsertImage' : 'InsertFile' };
    ES.openDialog('FileUpload.aspx?k=' + encodeURIComponent(ES.book.kk()), '50%', '25%');
};
// The upload is stored as chart/fileName: the cell holds its number and shows it (a picture
// where GetPicFile finds it).
ES.fileUploaded = function (fileName, opType, display) {
    var td = ES.book.picking, no = ES.book.uploadArgs.extra.split('|')[0];
    if (opType != 'InsertImage') { ES.book.change(td, no, display, '../chart/' + fileName); return; }
    ES.post('../RequestUrl/GetPicFile.aspx', { flag: 1, picNo: no }, function (r) { if (ES.book.ok(r)) ES.book.change(td, no, display, r.src); });
};
// A small menu beside element el: items [text, function].
ES.book.menu = function (el, items) {
    ES.book.menuOff();
    var m = document.createElement('div'), r = el.getBoundingClientRect();
    m.id = 'esMenu'; m.className = 'esMenu';
    items.forEach(function (it) {
        var d = document.createElement('div');
        d.textContent = it[0];
        d.onclick = function (e) { e.stopPropagation(); ES.book.menuOff(); it[1](); };
        m.appendChild(d);
    });
    m.style.left = (r.right + window.pageXOffset) + 'px';
    m.style.top = (r.top + window.pageYOffset) + 'px';
    m.onmouseleave = ES.book.menuOff;
    document.body.appendChild(m);
};
ES.book.menuOff = function () { var m = ES.byId('esMenu'); if (m) m.parentNode.removeChild(m); };
// The menu of a picture (kind 1) or file (0) of an editable cell: upload another, or remove it
// (delFile takes the stored file away).
function createMenu(e, kind) {
    for (var td = e.target; td.tagName != 'TD'; td = td.parentNode);
    if (!ES.book.editable(td)) return;
    ES.book.menu(e.target, [[kind == 1 ? 'Change picture' : 'Change file', function () { ES.book.upload(td); }],
        [kind == 1 ? 'Remove picture' : 'Remove file', function () {
            var f = td.getAttribute('src') || '';
            ES.get('../RequestUrl/delFile.aspx?sfN=' + encodeURIComponent(f.substring(f.lastIndexOf('/') + 1)), function () { });
            td.removeAttribute('src');
            ES.book.change(td, '');
        }]]);
}
// A picture of a cell that cannot be edited opens by itself.
function clickImage(e) {
    for (var td = e.target; td.tagName != 'TD'; td = td.parentNode);
    if (e.target.tagName == 'IMG' && !ES.book.editable(td)) window.open(e.target.src, '_blank');
}
// The chart's menu: getChart draws it again as another type.
ES.chart.initChartMenu = function (e) {
    var img = e.target;
    ES.book.menu(img, [['Columns', 0], ['Lines', 6], ['Pie', 18]].map(function (x) {
        return [x[0], function () {
            ES.book.call('getChart', { t: x[1], p: img.getAttribute('src').split('?')[0] }, function (r) { if (ES.book.ok(r)) ES.chart.redraw(img); });
        }];
    }));
};
ES.chart.redraw = function (img) { if (img) img.src = img.getAttribute('src').split('?')[0] + '?' + new Date().getTime(); };
// --- the toolbar: the buttons of the menus the server hands (thisMenu: hidden or disable) and
// of the rules it offers (thisRuleMenu: "name|id") ---
ES.book.toolbar = function () {
    var b = ES.book, ab = ES.ActiveBook, menu = window.thisMenu || {}, rules = window.thisRuleMenu || {}, bar = ES.byId('divAppToolBar');
    var items = [['btnSave', ab.BtnSaveTitle || 'Save', function () { b.save(''); }],
        ['btnSaveTempWi', 'Save for later', function () { b.save('btnSaveTempWi'); }],
        ['btnUntreadWi', 'Send back', function () { b.save('btnUntreadWi'); }],
        ['btnAppRules', 'Apply rules', b.chosenRules], ['btnQry', 'Query', b.chosenRules]];
    for (var id in rules) (function (x) { items.push([id, x[0], function () { b.rules(x[1]); }]); })(rules[id].split('|'));
    items.push(['btnSchedule', 'Progress', function () { ES.openDialog('ProcStateTree.aspx?wiId=' + encodeURIComponent(ab.WiId)); }],
        ['tbtn_print', 'Print', function () { b.print(false); }],
        ['tbtn_print_custom', 'Print options', function () { ES.openDialog('printOptions.aspx', '40%', '25%'); }],
        ['tbtn_excel_export', window.sExportExcelTitle || 'Export', b.exportXl]);
    items.forEach(function (it) {
        if (menu[it[0]] == 'hidden') return;
        var btn = document.createElement('input');
        btn.type = 'button'; btn.id = it[0]; btn.value = it[1]; btn.onclick = it[2];
        btn.disabled = menu[it[0]] == 'disable' || it[0] == 'tbtn_excel_export' && !!window.isDisableExcelExport || ab.readonly && !!rules[it[0]];
        bar.appendChild(btn);
    });
};
// Checks the book (verify, which also takes the unsent changes) and, when it passes, opens the
// save dialog; its errors are marked in their cells. Saving for later and sending back
// (submit) skip the checks; the rules to run before saving run first.
ES.book.save = function (submit) {
    var ab = ES.ActiveBook, go = function () {
        ES.book.call('verify', submit ? { verify: 'false' } : {}, function (r) {
            var err = document.querySelectorAll('td.esErr'), i;
            if (ES.byId('esMsg')) document.body.removeChild(ES.byId('esMsg'));
            for (i = 0; i < err.length; i++) ES.book.mark(err[i], '');
            if (r.errSpec) {
                for (i = 0; i < r.errSpec.length; i++) {
                    var x = r.errSpec[i], td = ES.book.cell(x.t, x.r, x.c);
                    if (td) ES.book.mark(td, ES.book.text(r.errMsg));
                }
                if (r.errSheetNo >= 0) ES.book.show(ES.byId('Panel' + r.errSheetNo).getAttribute('btn'));
            }
            if (ES.book.ok(r)) ES.openDialog(ab.saveUrl + (submit ? '&submit=' + submit : ''), '60%', '60%');
        });
    };
    if (!submit && ab.rulesBeforeSave) ES.book.rules(ab.rulesBeforeSave, go); else go();
};
// The rules ticked in the rules grid (hidSelRules).
ES.book.chosenRules = function () {
    var c = document.querySelectorAll('#GridRules input[type=checkbox]'), ids = [];
    for (var i = 0; i < c.length; i++) if (c[i].checked) ids.push(c[i].parentNode.querySelector('input[type=hidden]').value);
    if (!ids.length) { alert('Choose the rules to apply.'); return; }
    ES.byId('hidSelRules').value = ids.join(',');
    ES.book.rules(ids.join(','));
};
// Applies the rules ids (comma-joined), asking first for the values of their input variables
// (InputVar) where they have some; then cb.
ES.book.rules = function (ids, cb) {
    var vars = ES.byId('hidInputVars').value;
    var need = ids.split(',').filter(function (id) { return vars.indexOf('InputVars id="' + id + '"') >= 0; });
    ES.book.ruling = { ids: ids, cb: cb };
    if (need.length) ES.openDialog('InputVar.aspx?k=' + encodeURIComponent(ES.book.kk()) + '&sSelRules=' + need.join(','), '50%', '40%');
    else ES.book.applyRules('');
};
// InputVar's values: "rule id,name,value" joined by ";".
ES.book.inputsGiven = function (input) { ES.closeDialog(); ES.byId('hidInputs').value = input; ES.book.applyRules(input); };
ES.book.applyRules = function (input) {
    var x = ES.book.ruling, p = ES.book.cur ? ES.book.at(ES.book.cur) : { t: +ES.byId('txtCurSheet').value || 0, r: 0, c: 0 };
    ES.book.call('applyRules', { rules: x.ids, input: input, t: 'grid' + p.t, r: p.r, c: p.c }, function (r) {
        if (!ES.book.ok(r)) return;
        ES.book.apply(r);
        if (x.cb && !r.expand) x.cb();
    });
};
// InputVar: the value column of its grid (rule id, rule, name, type, value) takes text boxes;
// its OK hands the values to the form.
ES.book.inputVars = function () {
    var g = ES.byId('Grid');
    for (var r = 1; g && r < g.rows.length; r++) {
        var td = g.rows[r].cells[4], box = document.createElement('input');
        box.value = td.textContent.replace(/\u00a0/g, '').trim();
        td.innerHTML = '';
        td.appendChild(box);
    }
};
ES.book.inputsOk = function () {
    var g = ES.byId('Grid'), a = [];
    for (var r = 1; g && r < g.rows.length; r++) {
        var c = g.rows[r].cells;
        a.push([c[0].textContent, c[2].textContent, c[4].firstChild.value].join(','));
    }
    window.parent.ES.book.inputsGiven(a.join(';'));
};
// Main1's insert and delete row or column: the table of the current cell grows or shrinks by
// the number asked, once the unsent changes are in.
ES.book.rowCol = function (id) {
    var ins = id.indexOf('Insert') > 0, td = ES.book.cur;
    if (!td || !td.hasAttribute('e')) { alert('Choose a cell of a table that grows first.'); return; }
    var n = prompt(ins ? 'How many to insert?' : 'How many to delete?', '1');
    if (!(+n > 0)) return;
    ES.byId(ins ? 'hidNumIns' : 'hidNumDel').value = +n;
    ES.book.flush(function () { __doPostBack(id, ''); });
};
// Prints the book (only the current sheet when activeOnly): getPrintData takes the unsent
// changes, the page prints with the sheet's page settings (printing), afterPrint records it.
ES.book.print = function (activeOnly) {
    var sh = +ES.byId('txtCurSheet').value || 0;
    ES.closeDialog();
    ES.book.call('getPrintData', { options: '0,0,' + (activeOnly ? 1 : 0), activesheet: sh }, function (r) {
        if (!ES.book.ok(r)) return;
        var pr = (window.printing || {})[sh + 1] || {}, css = ES.byId('esPrintCss') || document.head.appendChild(document.createElement('style'));
        var m = [pr.topMargin, pr.rightMargin, pr.bottomMargin, pr.leftMargin].map(function (x) { return (+x || 0) + 'cm'; }).join(' ');
        css.id = 'esPrintCss';
        css.textContent = '@page { size: ' + (pr.portrait === false ? 'landscape' : 'portrait') + '; margin: ' + m + ' } @media print { ' +
            'body::before { content: ' + JSON.stringify(pr.header || '') + '; display: block; text-align: center } ' +
            'body::after { content: ' + JSON.stringify(pr.footer || '') + '; display: block; text-align: center }' + (activeOnly ? '' : ' div[btn] { display: block !important }') + ' }';
        window.print();
        if (ES.ActiveBook.rcId) ES.get('../RequestUrl/afterPrint.aspx?rcId=' + encodeURIComponent(ES.ActiveBook.rcId), function () { });
    });
};
// The export dialog (Export.aspx) of the book's template, cases and key.
ES.book.exportXl = function () {
    ES.openDialog('Export.aspx?t=' + encodeURIComponent(window.sRtid_main) + '&s=' + encodeURIComponent(window.sRcid_main || '') +
        '&f=' + encodeURIComponent(window.sFormFlag || '') + '&kk=' + encodeURIComponent(ES.book.kk()), '50%', '40%');
};
// Export.aspx's OK: getExportUrl writes the template's file under chart/, and the browser
// fetches it.
ES.book.exportFile = function () {
    var path = ES.byId('txtPath').value, msg = ES.byId('message');
    if (!path.trim()) { alert('Enter the folder to export to.'); return; }
    ES.get('../RequestUrl/getExportUrl.aspx?sTid=' + encodeURIComponent(ES.byId('hidRtId').value) + '&sPath=' + encodeURIComponent(path), function (r) {
        if (!r.sRturl) { msg.textContent = ES.book.text(r.errMsg || 'error'); return; }
        var a = document.createElement('a');
        a.href = r.sRturl; a.download = r.sFileName; a.textContent = r.sFileName;
        msg.innerHTML = '';
        msg.appendChild(a);
        a.click();
    });
};
// Starts the editing of the page's book: the toolbar, the row and column buttons, the cells.
ES.book.init = function () {
    if (ES.ActiveBook.pageLoadError) return;
    ES.book.toolbar();
    ['btnInsertRow', 'btnInsertCol', 'btnDelRow', 'btnDelCol'].forEach(function (id) {
        var b = ES.byId(id);
        if (b) b.onclick = function () { ES.book.rowCol(id); };
    });
    if (ES.ActiveBook.readonly && ES.byId('trEditorBar')) ES.byId('trEditorBar').style.display = 'none';
    ES.byId('PanelTotal').addEventListener('click', ES.book.clicked);
    document.addEventListener('click', ES.book.menuOff);
};
