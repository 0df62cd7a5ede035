// Navigation and picker trees.
// Marks the clicked node of the tree as the selected one (TreeNodeEx passes the node element, left_begin1 the event).
function nodeClicked(x) {
    var el = x && x.target ? x.target : x;
    if (!el || !el.tagName) return;
    var prev = ES.byId('esSelNode');
    if (prev) { prev.id = ''; prev.style.fontWeight = ''; }
    el.id = el.id || 'esSelNode';
    if (el.id == 'esSelNode') el.style.fontWeight = 'bold';
}
// The template picker (ShowRt): a click on a template node puts its id and name in txtTiD and txtTname.
function initTree() {
    var t = ES.byId('tvTreeView'); if (!t) return;
    t.addEventListener('click', function (e) {
        var el = e.target;
        while (el && el != t && !el.id) el = el.parentNode;
        if (!el || el == t) return;
        if (ES.byId('txtTiD')) ES.byId('txtTiD').value = el.id;
        if (ES.byId('txtTname')) ES.byId('txtTname').value = (el.textContent || '').trim();
    });
}
