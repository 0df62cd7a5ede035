// Client helpers shared by the site's pages.
var ES = window.ES || {};
ES.reqNo = 0;
// The server answers with JavaScript object literals; some come with their quotes escaped (\"), as a string body.
ES.parse = function (text) {
    try { return (new Function('return (' + text + ');'))(); }
    catch (e) { return (new Function('return (' + (new Function('return "' + text + '";'))() + ');'))(); }
};
// Sends a request to url with the xh-id header the endpoints echo; cb(reply object).
ES.send = function (method, url, type, body, cb) {
    var x = new XMLHttpRequest();
    x.open(method, url, true);
    if (type) x.setRequestHeader('Content-Type', type);
    x.setRequestHeader('xh-id', String(++ES.reqNo));
    x.onreadystatechange = function () {
        if (x.readyState != 4) return;
        var r;
        try { r = ES.parse(x.responseText); } catch (e) { r = { isOk: false, errMsg: x.responseText }; }
        cb(r);
    };
    x.send(body);
};
// POSTs fields (an object) to url; cb(reply object).
ES.post = function (url, fields, cb) {
    var body = [];
    for (var k in fields) body.push(encodeURIComponent(k) + '=' + encodeURIComponent(fields[k]));
    ES.send('POST', url, 'application/x-www-form-urlencoded', body.join('&'), cb);
};
ES.get = function (url, cb) { ES.send('GET', url, null, null, cb); };
ES.byId = function (id) { return document.getElementById(id); };
// Hides the waiting notice a parent frame shows while a child page works.
ES.hidWaiting = function () { var w = ES.byId('esWaiting'); if (w) w.style.display = 'none'; };
// Signs out (leave.aspx checks the books in and ends the session), then shows the sign-in page.
ES.signOut = function (root) {
    ES.post(root + 'RequestUrl/leave.aspx', { useBy: 'checkout' }, function () { top.location.href = root + 'index.aspx'; });
    return false;
};
// Shows or hides group n of the menu Menu.vb writes (cells Aux<n> and Content<n>).
function turnit(n) {
    var c = ES.byId('Content' + n), a = ES.byId('Aux' + n);
    if (!c) return;
    var show = c.style.display == 'none';
    c.style.display = a.style.display = show ? '' : 'none';
}
// Closes a dialog page: the window itself, or the frame dialog its parent opened.
function doCancel() {
    if (window.parent != window && window.parent.ES && window.parent.ES.closeDialog) window.parent.ES.closeDialog();
    else window.close();
}
// Opens url in a frame dialog over the page; the dialog's page closes it through ES.closeDialog.
ES.openDialog = function (url, w, h) {
    ES.closeDialog();
    var f = document.createElement('iframe');
    f.id = 'esDialog'; f.src = url;
    f.style.cssText = 'position:fixed;left:10%;top:5%;width:' + (w || '80%') + ';height:' + (h || '85%') + ';background:#fff;border:1px solid #666;z-index:100';
    document.body.appendChild(f);
};
ES.closeDialog = function (reload) {
    var f = ES.byId('esDialog');
    if (f) f.parentNode.removeChild(f);
    if (reload) window.location.reload();
};
