// Lists, record frames and messages.
// rcHead's menu: 1 opens a new record, 2 the query conditions, 4 the record list (in the frame below).
function clkMenu(n) {
    var rep = ES.byId('hidRepRef') ? ES.byId('hidRepRef').value : '', flag = ES.byId('hidFlag') ? ES.byId('hidFlag').value : '';
    var target = window.parent.frames['rcMain'];
    if (n == 1) window.parent.location.href = 'main.aspx?repref=' + encodeURIComponent(rep) + '&flag=' + encodeURIComponent(flag) + '&aepUrl=rcFrame.aspx&isReadOnly=0';
    else if (n == 2) target.location.href = 'dataCond.aspx?aepUrl=dataQuery.aspx';
    else if (n == 4) target.location.href = 'dataQuery.aspx';
}
// DoWiCond: the dates can be typed only when the date condition is chosen.
function enableDates(on) { ['txtStartDate', 'txtEndDate', 'imgStart', 'imgEnd'].forEach(function (id) { ES.byId(id).disabled = !on; }); }
// Opens the batch processing page the to-do list built.
function BatchDowiClick(url) { window.location.href = url; }
// Shows the new-message notice: a title and the message text (already HTML).
function popmsg(title, msg) {
    var d = document.createElement('div');
    d.className = 'popmsg';
    d.innerHTML = '<b></b><div></div>';
    d.firstChild.appendChild(document.createTextNode(title));
    d.lastChild.innerHTML = msg;
    d.onclick = function () { d.parentNode.removeChild(d); };
    document.body.appendChild(d);
}
// Checks a date typed into a condition field; returns it as yyyy-mm-dd, or '' when it is no date.
function chkDateType(s) {
    var m = /^\s*(\d{4})[-\/.](\d{1,2})[-\/.](\d{1,2})\s*$/.exec(s || '');
    if (!m) return '';
    var d = new Date(+m[1], +m[2] - 1, +m[3]);
    if (d.getMonth() != +m[2] - 1) return '';
    return m[1] + '-' + ('0' + m[2]).slice(-2) + '-' + ('0' + m[3]).slice(-2);
}
// Turns the condition field into a date field (the browser's calendar) when the icon is pointed at.
function calendarInit(txtId, iconId) {
    var t = ES.byId(txtId);
    if (t && t.type != 'date') { try { t.type = 'date'; } catch (e) { } }
}
// Highlights row n (1-based, 0 = header) of the page's grid and remembers it.
function setRow(n, selColor, outColor) {
    var tables = document.getElementsByTagName('table');
    for (var i = 0; i < tables.length; i++) {
        if (!/grd$/.test(tables[i].id)) continue;
        for (var r = 1; r < tables[i].rows.length; r++) tables[i].rows[r].style.backgroundColor = r == n ? selColor : outColor;
    }
    ES.selRow = n;
}
// Posts the message page back a little over a minute after it loads: the server looks for new
// messages once more than 60 whole seconds have passed since it last looked.
function pollMsg() { setTimeout(function () { document.forms[0].submit(); }, 62000); }
// The Progress page: a row for each work item of the case of the work item wiId (query).
function showSchedule() {
    var m = /[?&]wiId=([^&]*)/i.exec(location.search), states = { '0': 'To do', '2': 'Done' };
    ES.get('../RequestUrl/ProcStateTree1.aspx?wiId=' + (m ? m[1] : ''), function (r) {
        var wis = r.schedule ? r.schedule[1] : [];
        for (var i = 0; i < wis.length; i++) {
            var a = wis[i].wi[0], row = ES.byId('schedule').insertRow(-1);
            var v = [a.task, a.user, states[a.state] || a.state, a.creTime, a.comDate];
            for (var j = 0; j < v.length; j++) row.insertCell(-1).appendChild(document.createTextNode(v[j]));
        }
    });
}
// The view export dialog's OK: the view's rows (this page or all) as a text file, which opens.
ES.exportView = function () {
    ES.get('../RequestUrl/getExportViewUrl.aspx?exportAll=' + ES.byId('rdoAll').checked + '&sPath=' + encodeURIComponent(ES.byId('txtPath').value), function (r) {
        if (r.isOk) window.open(r.sRturl); else ES.byId('message').innerHTML = r.errMsg || '';
    });
};
