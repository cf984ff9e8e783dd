// Client functions that the billing pages' code-behind attaches to links and buttons.
function showBillingPages(id, url) { document.getElementById('ifrmBilling').src = url; return false; }
function OpenTabbedPage(url, name, tab) { window.location.href = url + '?tabname=' + tab; }
function OpenPage(url, name) { window.location.href = url; }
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
