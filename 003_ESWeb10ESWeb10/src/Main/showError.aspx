<%@ Page %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Error</title>
<link rel="stylesheet" href="../css/es.css" />
</head>
<body>
<h4>Error <span id="errNumber"></span></h4>
<pre id="errMessage"></pre>
<input type="button" value="Close" onclick="window.close()" />
<script type="text/javascript">
// Shows the error number and message errWindow.errDebug passes in the query string.
(function () {
    var q = window.location.search.substring(1).split('&');
    for (var i = 0; i < q.length; i++) {
        var p = q[i].split('='), el = document.getElementById(p[0]);
        if (el && p.length > 1) el.appendChild(document.createTextNode(decodeURIComponent(p[1].replace(/\+/g, ' '))));
    }
})();
</script>
</body>
</html>
