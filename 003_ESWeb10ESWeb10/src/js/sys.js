// Administration pages, user and role pickers.
// Callbacks of the dialogs a host page opened with ES.openDialog: close the dialog, reloading after a save.
// The department dialogs' host (sysUsersSet) builds its tree on a fresh request only, so it is requested anew
// after sysDept's save; it shows no administrators, so sysDeptAdmin's OK needs no reload.
function closeAcl() { ES.closeDialog(true); }
function AfterDeptAdmin() { ES.closeDialog(); }
function AfterRoleUser(ids) { ES.closeDialog(!!ids); }
function ReturnDeptsSet(saved) { ES.closeDialog(); if (saved) location.replace(location.href); }
// sysUsersSet: opens for the department selected in the tree sysDept for a new department under it (what
// 'new') or to rename it ('rename'), or sysDeptAdmin for its administrators ('admin').
ES.deptDialog = function (what) {
    var ul = ES.byId('tvTreeView').getElementsByTagName('ul')[0], li = null, idx = ES.byId('tvTreeView_sel').value;
    if (idx) idx.split('.').forEach(function (i) { li = ul && ul.children[+i]; ul = li && li.getElementsByTagName('ul')[0]; });
    var a = li && li.getElementsByTagName('a')[0];
    if (!a) { alert('Choose a department first.'); return; }
    var id = a.id.substring(1), name = encodeURIComponent(a.textContent);
    if (what == 'admin') ES.openDialog('sysDeptAdmin.aspx?deptId=' + id + '&deptName=' + name, '60%', '70%');
    else ES.openDialog('sysDept.aspx?' + (what == 'new' ? 'superDeptId=' + id + '&superDeptName=' : 'dept=') + name, '50%', '40%');
};
// selUser1: lists the users already chosen (comma-separated names and ids).
function showUsersToList(names, ids) {
    var l = ES.byId('lstSelUsers'); if (!l) return;
    var n = names ? names.split(',') : [], v = ids ? ids.split(',') : [];
    l.options.length = 0;
    for (var i = 0; i < n.length; i++) l.options.add(new Option(n[i], v[i] || ''));
    ES.byId('hidselUser').value = names; ES.byId('hidselIds').value = ids;
}
// The links of the checked nodes of the tree tvTreeView.
ES.checkedNodes = function () {
    var b = ES.byId('tvTreeView').getElementsByTagName('input'), a = [];
    for (var i = 0; i < b.length; i++) if (b[i].checked) a.push(b[i].parentNode.getElementsByTagName('a')[0]);
    return a;
};
// selUser1: the users of the checked departments or roles (roles within the department of cboDept)
// are listed by SelGrid in frame frmUsers.
function showSelUsers() {
    var ids = ES.checkedNodes().map(function (a) { return a.id.substring(2); }), q = new URLSearchParams(location.search);
    ES.byId('frmUsers').src = 'SelGrid.aspx?u=' + ids.join(',') + '&p=' + ES.byId('cboDR').value + '&m=' + ES.byId('cboDept').value +
        '&s=' + encodeURIComponent(q.get('ExceptCom') || '') + '&r=' + encodeURIComponent(q.get('rtId') || '');
}
// selUser1: the users chosen in SelGrid's list join the chosen users (once each); the chosen users
// selected are taken out.
function addSelUsers() {
    var f = ES.byId('frmUsers').contentWindow.document.getElementById('lstUsers'), t = ES.byId('lstSelUsers');
    for (var i = 0; f && i < f.options.length; i++)
        if (f.options[i].selected && !Array.prototype.some.call(t.options, function (o) { return o.value == f.options[i].value; }))
            t.options.add(new Option(f.options[i].text, f.options[i].value));
}
function removeSelUsers() { var t = ES.byId('lstSelUsers'); for (var i = t.options.length - 1; i >= 0; i--) if (t.options[i].selected) t.remove(i); }
// A picker's OK: hands the chosen ids and names (comma lists) to the window that opened it, and closes.
ES.returnPicked = function (ids, names) {
    var o = window.opener || window.parent;
    if (o && o.ES && o.ES.setPicked) o.ES.setPicked(ids.join(','), names.join(','));
    doCancel();
    return false;
};
// selUser1's and ShowSelectRoles' OK: the options of list id are the choice.
ES.returnList = function (id) {
    var l = ES.byId(id), ids = [], names = [];
    for (var i = 0; i < l.options.length; i++) { ids.push(l.options[i].value); names.push(l.options[i].text); }
    return ES.returnPicked(ids, names);
};
// sysSelectDepts' OK: the checked departments are the choice (only one with hidnoMulti 1).
ES.returnDepts = function () {
    var a = ES.checkedNodes(), ids = a.map(function (x) { return x.id.substring(1); }), names = a.map(function (x) { return x.textContent; });
    if (ES.byId('hidnoMulti').value == '1' && ids.length > 1) { alert('Choose one department.'); return false; }
    return ES.returnPicked(ids, names);
};
// Moves the selected (or all) options of list from into list to.
function moveItems(from, to, all) {
    var f = ES.byId(from), t = ES.byId(to);
    for (var i = 0; i < f.options.length; i++) if (all || f.options[i].selected) { t.options.add(new Option(f.options[i].text, f.options[i].value)); f.remove(i--); }
}
// sysTmpDesigner: a click in cell col of row (0 = the header: the whole column) flips its check box.
ES.flipCell = function (row, col) {
    var g = ES.byId('grd'), ev = window.event;
    if (!g || row != 0 && ev && ev.target && ev.target.tagName == 'INPUT') return;
    var box = function (r) { return g.rows[r] && g.rows[r].cells[col] && g.rows[r].cells[col].getElementsByTagName('input')[0]; };
    if (row != 0) { if (box(row)) box(row).checked = !box(row).checked; return; }
    var on = box(1) ? !box(1).checked : true;
    for (var r = 1; r < g.rows.length; r++) if (box(r)) box(r).checked = on;
};
function setChk(row) { ES.flipCell(row, 2); }
function setchkDgnChk(row, col) { ES.flipCell(row, col); }
// sysTmpAuth: marks row n of the rights table as the current one (and shows its rights when they are open).
function setCurruntRow(n) {
    var t = ES.byId('tbAcl'), d = ES.byId('divRights'); if (!t) return;
    for (var r = 1; r < t.rows.length; r++) t.rows[r].style.backgroundColor = r == n ? '#cde' : '';
    ES.curRow = n;
    if (d && !d.style.display) ES.aclFromRow();
}
// sysTmpAuth: posts the rows of the rights table through linkSave, one a line of "|"-joined cells (a check box as true or false).
function saveAcl() {
    var t = ES.byId('tbAcl'), rows = [];
    for (var r = 1; t && r < t.rows.length; r++) {
        for (var c = t.rows[r].cells, v = [], i = 0; i < c.length; i++) { var b = c[i].getElementsByTagName('input')[0]; v.push(b && b.type == 'checkbox' ? b.checked : c[i].textContent); }
        rows.push(v.join('|'));
    }
    ES.byId('hidData').value = rows.join('\n');
    __doPostBack('linkSave', '');
}
// sysTmpAuth: picks the departments of rights row n in the department tree.
function openDept(n, isOuter) {
    setCurruntRow(n);
    ES.setPicked = function (ids, names) {
        var c = ES.byId('tbAcl').rows[n].cells;
        c[3].textContent = ids; c[4].firstChild.nodeValue = names;
    };
    ES.openDialog('sysSelectDepts.aspx?isAllowOuter=' + (isOuter ? 1 : 0), '50%', '70%');
}
// sysTmpAuth: adds the roles (type 0) or users (1) picked in ShowSelectRoles or selUser1 that have no row yet.
ES.aclAdd = function (type) {
    var t = ES.byId('tbAcl'), have = [];
    for (var r = 1; r < t.rows.length; r++) if (t.rows[r].cells[25].textContent == type) have.push(t.rows[r].cells[20].textContent);
    ES.setPicked = function (ids, names) {
        ids = ids ? ids.split(',') : []; names = names.split(',');
        for (var i = 0; i < ids.length; i++) if (have.indexOf(ids[i]) < 0) ES.aclRow(type, ids[i], names[i]);
    };
    ES.openDialog(type ? '../Appfunc/selUser1.aspx' : '../Appfunc/ShowSelectRoles.aspx');
};
// sysTmpAuth: a row with no rights for role or user id, its cells as AddRowToTable writes them (hidden as the
// header's): kind, name, deptScope, deptIds, departments (a role's with its picker), fill, new … import,
// readScope, partInProc, fillBySub, fillBySuper, fldsEditable, fldsHidden, authId, roleId or userId, selfupd,
// byFlds, expSpec, expDesc, authType.
ES.aclRow = function (type, id, name) {
    var t = ES.byId('tbAcl'), tr = t.insertRow(-1), h = t.rows[0].cells;
    var v = [type ? 'User' : 'Role', name, 0, '', '(all departments)', 'False', '', '', '', '', '', '', '', 0, 0, 0, 0, '', '', '', id, 0, '', '', '', type];
    for (var i = 0; i < v.length; i++) {
        var c = tr.insertCell(-1); c.style.display = h[i].style.display;
        if (i >= 6 && i <= 12) c.innerHTML = "<input type='checkbox' id='chk'>"; else c.textContent = v[i];
    }
    if (!type) tr.cells[4].innerHTML += "<input type='button' id='btn' value='...'>";
    ES.aclRenumber();
    setCurruntRow(tr.rowIndex);
};
// sysTmpAuth: the clicks of the rows and of their department pickers follow the rows' places.
ES.aclRenumber = function () {
    var t = ES.byId('tbAcl'), o = +ES.byId('hidIsOuter').value;
    for (var r = 1; r < t.rows.length; r++) {
        t.rows[r].onclick = function () { setCurruntRow(this.rowIndex); };
        var b = t.rows[r].cells[4].getElementsByTagName('input')[0];
        if (b) b.onclick = function () { openDept(this.parentNode.parentNode.rowIndex, o); };
    }
};
// sysTmpAuth: removes the current row.
ES.aclRemove = function () {
    var t = ES.byId('tbAcl'), n = ES.curRow;
    if (!t || !n || !t.rows[n]) { alert('Choose a row first.'); return; }
    t.deleteRow(n);
    ES.aclRenumber();
    if (t.rows.length > 1) setCurruntRow(Math.min(n, t.rows.length - 1));
    else { ES.curRow = 0; ES.byId('divRights').style.display = 'none'; }
};
// sysTmpAuth "Rights": opens the detailed rights of the current row in the tabs; each change goes into the row.
// Read scope: readScope, chkSelf partInProc, chkBySub fillBySub, the checked department fields (chkFld1-4 and
// selFld1-4) byFlds, and with chkFld5 the special rights typed in txtDesc expSpec (expDesc their text); hidden
// fields (selhideScope, tvTreeView): fldsHidden; editable fields (selScope, tv2; all when empty): fldsEditable,
// chkOnlySelf selfupd. Field lists are comma lists of field ids.
ES.aclShow = function () {
    var t = ES.byId('tbAcl');
    if (!t || !ES.curRow || !t.rows[ES.curRow]) { alert('Choose a row first.'); return; }
    ES.byId('divRights').style.display = '';
    ES.aclFromRow();
};
// The tabs of the detailed rights: shows tab n.
ES.aclTab = function (n) {
    for (var i = 1; i <= 3; i++) { ES.byId('tab' + i).style.display = i == n ? '' : 'none'; ES.byId('tdTab' + i).style.fontWeight = i == n ? 'bold' : ''; }
};
// The field ids (nodes F<id>) checked in tree, once those of the comma list ids (when given) are checked.
ES.aclTree = function (tree, ids) {
    var a = ES.byId(tree).getElementsByTagName('a'), u = ES.byId(tree).getElementsByTagName('ul'), on = [];
    for (var i = 0; i < u.length; i++) u[i].style.display = '';
    for (i = 0; i < a.length; i++) {
        var b = a[i].parentNode.getElementsByTagName('input')[0], f = a[i].id.charAt(0) == 'F';
        if (ids != null) b.checked = f && (',' + ids + ',').indexOf(',' + a[i].id.substring(1) + ',') >= 0;
        if (f && b.checked) on.push(a[i].id.substring(1));
    }
    return on.join(',');
};
// The trees show only with the chosen fields.
ES.aclScopes = function () {
    ES.byId('divSelFld').style.display = ES.byId('selhideScope').value == 'sel' ? '' : 'none';
    ES.byId('divFld').style.display = ES.byId('selScope').value == 'sel' ? '' : 'none';
};
ES.aclFromRow = function () {
    var c = ES.byId('tbAcl').rows[ES.curRow].cells, v = function (i) { return c[i].textContent; }, f = v(22).split(',');
    ES.byId('selReadScope').value = v(13);
    ES.byId('chkSelf').checked = +v(14) != 0;
    ES.byId('chkBySub').checked = +v(15) != 0;
    for (var i = 1; i <= 4; i++) {
        var s = ES.byId('selFld' + i); s.selectedIndex = 0;
        if (f[i - 1]) s.value = f[i - 1];
        ES.byId('chkFld' + i).checked = !!f[i - 1];
    }
    ES.byId('chkFld5').checked = v(23) != '';
    ES.byId('txtDesc').value = v(24);
    ES.byId('selhideScope').value = v(18) ? 'sel' : 'none';
    ES.aclTree('tvTreeView', v(18));
    ES.byId('selScope').value = v(17) ? 'sel' : 'all';
    ES.aclTree('tv2', v(17));
    ES.byId('chkOnlySelf').checked = +v(21) != 0;
    ES.aclScopes();
};
// A change in the tabs (a table's box in a tree sets its fields' boxes) goes into the current row.
ES.aclToRow = function (e) {
    var c = ES.byId('tbAcl').rows[ES.curRow].cells, f = [], b = e.target.parentNode.getElementsByTagName('input');
    if (e.target.parentNode.tagName == 'LI') for (var i = 1; i < b.length; i++) b[i].checked = e.target.checked;
    for (i = 1; i <= 4; i++) if (ES.byId('chkFld' + i).checked && ES.byId('selFld' + i).value) f.push(ES.byId('selFld' + i).value);
    c[13].textContent = ES.byId('selReadScope').value;
    c[14].textContent = ES.byId('chkSelf').checked ? 1 : 0;
    c[15].textContent = ES.byId('chkBySub').checked ? 1 : 0;
    c[17].textContent = ES.byId('selScope').value == 'sel' ? ES.aclTree('tv2') : '';
    c[18].textContent = ES.byId('selhideScope').value == 'sel' ? ES.aclTree('tvTreeView') : '';
    c[21].textContent = ES.byId('chkOnlySelf').checked ? 1 : 0;
    c[22].textContent = f.join(',');
    c[23].textContent = ES.byId('chkFld5').checked ? ES.byId('txtDesc').value : '';
    c[24].textContent = ES.byId('txtDesc').value;
    ES.aclScopes();
};
// DefinedUrl: a link needs a name and a path before it is saved.
function checkUrlData() {
    var n = ES.byId('txtUrlName'), p = ES.byId('txtUrlPath');
    if (!n.value.replace(/\s/g, '') || !p.value.replace(/\s/g, '')) { alert('Enter the name and the address of the link.'); return false; }
    return true;
}
// DefinedUrl: after adding a link, offers to add another one.
function IsAddNextRecord() {
    if (confirm('The link is saved. Add another one?')) window.location.href = 'DefinedUrl.aspx?sType=AddRs';
    else doCancel();
}
// DefinedUrl: after editing a link, back to the list of links.
function GoDefinedUrlList() { doCancel(); }
// DefinedUrl: shows the roles (comma lists) and their departments ("|" between roles) that may use the
// link, and keeps them for the save in hidRoles and hidDepts ("id|name" and "deptIds|deptNames", ":" between roles).
function ShowLinkAcl(roleIds, roleNames, deptIds, deptNames) {
    var d = ES.byId('divRoles'); if (!d) return;
    var ids = roleIds ? roleIds.split(',') : [], n = (roleNames || '').split(','), di = (deptIds || '').split('|'), dn = (deptNames || '').split('|'), r = [], p = [];
    for (var i = 0; i < ids.length; i++) { r.push(ids[i] + '|' + n[i]); p.push((di[i] || '') + '|' + (dn[i] || '')); }
    ES.byId('hidRoleIds').value = roleIds || ''; ES.byId('hidRoleNames').value = roleNames || '';
    ES.byId('hidRoles').value = r.join(':'); ES.byId('hidDepts').value = p.join(':');
    d.textContent = [roleNames, deptNames].filter(function (s) { return s && s.replace(/\|/g, ''); }).join('; ');
}
// DefinedUrl: picks the link's roles in ShowSelectRoles; a role kept keeps its departments.
function selectRoles() {
    ES.setPicked = function (ids, names) {
        var keep = {}, r = ES.byId('hidRoles').value.split(':'), d = ES.byId('hidDepts').value.split(':'), di = [], dn = [];
        for (var i = 0; i < r.length; i++) keep[r[i].split('|')[0]] = (d[i] || '|').split('|');
        ids.split(',').forEach(function (id) { var k = keep[id] || ['', '']; di.push(k[0]); dn.push(k[1]); });
        ShowLinkAcl(ids, names, di.join('|'), dn.join('|'));
    };
    ES.openDialog('../Appfunc/ShowSelectRoles.aspx?Ids=' + encodeURIComponent(ES.byId('hidRoleIds').value), '50%', '70%');
}
// DefinedUrl: a class typed in txtRtClass is the link's class as SetSave reads it (hidRtClass), with no picked
// class id (hidTmpClassId empty: 0).
function setUrlClass(t) { ES.byId('hidRtClass').value = t.value; ES.byId('hidTmpClassId').value = ''; }
// DefinedUrl's Clear: empties the link's fields, its parameter and its roles.
function clearUrlData() {
    ['txtRtClass', 'txtUrlName', 'txtUrlPath', 'txtUrlDes', 'hidRtClass', 'hidTmpClassId'].forEach(function (id) { ES.byId(id).value = ''; });
    var p = ES.byId('grd').getElementsByTagName('input');
    for (var i = 0; i < p.length; i++) if (p[i].type == 'checkbox') p[i].checked = false; else p[i].value = '';
    ShowLinkAcl('', '', '', '');
}
// userreq: picks the user's department (one) in sysSelectDepts: its name in txtDept, its id in hidDeptId.
function selectDept() {
    ES.setPicked = function (ids, names) { ES.byId('txtDept').value = names; ES.byId('hidDeptId').value = ids; };
    ES.openDialog('../sys/sysSelectDepts.aspx?noMulti=1', '50%', '70%');
}
// sysTmpSet: opens page (sysTmpAuth or sysTmpDesigner) for the template chosen in the list frame.
ES.tmpDialog = function (page) {
    var f = window.frames['frmGrd'], d = f && f.document, g = d && d.getElementById('grd');
    var row = g && f.ES && f.ES.selRow ? g.rows[f.ES.selRow] : null;
    if (!row) { alert('Choose a template in the list first.'); return; }
    ES.openDialog(page + '?rtId=' + encodeURIComponent(row.cells[6].textContent) + '&rtName=' + encodeURIComponent(row.cells[1].textContent));
};
