// Client functions that the billing pages' code-behind attaches to links and buttons.
function showBillingPages(id, url) { document.getElementById('ifrmBilling').src = url; return false; }
function OpenTabbedPage(url, name, tab) { var w = window.open(url + '?tabname=' + tab, name); if (w) w.focus(); return false; }
function OpenPage(url, name) { var w = window.open(url, name); if (w) w.focus(); return false; }
function LogoutNavigator() { window.top.close(); }
function ShowMemo() { window.open('IRMemo.aspx', 'IRMemo', 'width=500,height=400'); }
function selectAll(id) {
    var on = document.getElementById(id).checked, els = document.getElementsByTagName('input');
    for (var i = 0; i < els.length; i++) if (els[i].type == 'checkbox' && els[i].id.indexOf('chkSelect') >= 0) els[i].checked = on;
}
function num(v) { v = parseFloat(String(v).replace(/[^0-9.\-]/g, '')); return isNaN(v) ? 0 : v; }
function calculate() {
    var els = document.getElementsByTagName('input'), sum = 0;
    for (var i = 0; i < els.length; i++) if (els[i].id.indexOf('txtAmntApp') >= 0) sum += num(els[i].value);
    document.getElementById('txtrem').value = (num(document.getElementById('txtAmount').value) - sum).toFixed(2);
}
function fillRemainder() { calculate(); }
// Type-ahead for a list box: the typed comma-separated entries become the list's selected items.
function GetItems(box, id) {
    var l = document.getElementById(id);
    if (!l || !(l.size > 1)) return;
    l.multiple = true; l.options.length = 0;
    var parts = box.value.split(',');
    for (var i = 0; i < parts.length; i++) { var v = parts[i].replace(/^\s+|\s+$/g, ''); if (v) l.options[l.options.length] = new Option(v, v, true, true); }
}
