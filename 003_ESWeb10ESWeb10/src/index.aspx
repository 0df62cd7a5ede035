<%@ Page %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Sign in</title>
<link rel="stylesheet" href="css/es.css" />
<script type="text/javascript" src="js/es.js"></script>
<script type="text/javascript">
// Shows a new captcha image from the server.
function refreshCode() {
    ES.get('RequestUrl/getImgCode.aspx?sType=0&sWidth=80&sHeight=24&t=' + new Date().getTime(), function (r) {
        if (r.isOk) ES.byId('imgCode').src = r.oImg;
        else showMsg(r.errMsg);
    });
}
function showMsg(s) { ES.byId('msg').innerHTML = ''; ES.byId('msg').appendChild(document.createTextNode(s || '')); }
// Checks the captcha, then signs in; on success the frameset replaces this page.
function doLogin() {
    showMsg('');
    var code = ES.byId('txtCode').value;
    ES.get('RequestUrl/getImgCode.aspx?sType=1&sSendVfCode=' + encodeURIComponent(code), function (v) {
        if (!v.isOk) { showMsg(v.errMsg); refreshCode(); return; }
        ES.post('RequestUrl/customLogin.aspx', {
            uLogin: ES.byId('uLogin').value, uPwd: ES.byId('uPwd').value,
            uDB: '', uVerify: '1', uOp: 'login'
        }, function (r) {
            if (r.isOk) window.location.href = 'Main/frameset.aspx';
            else { showMsg(r.errMsg); refreshCode(); }
        });
    });
    return false;
}
</script>
</head>
<body onload="refreshCode()">
<form id="loginForm" onsubmit="return doLogin()">
<table class="login">
<tr><td>User name</td><td><input type="text" id="uLogin" name="uLogin" /></td></tr>
<tr><td>Password</td><td><input type="password" id="uPwd" name="uPwd" /></td></tr>
<tr><td>Code</td><td><input type="text" id="txtCode" size="6" /> <img id="imgCode" alt="" onclick="refreshCode()" /></td></tr>
<tr><td></td><td><input type="submit" id="btnLogin" value="Sign in" /> <input type="submit" id="btnReg" form="regForm" value="Register" /></td></tr>
<tr><td></td><td id="msg" class="err"></td></tr>
</table>
</form>
<form id="regForm" method="post" action="Main/userreq.aspx"><input type="hidden" name="txtServerName" value="" /></form>
</body>
</html>
