// Client functions the time and expense pages call (plain versions).
function showTEPages(id, url) { var f = document.getElementById('objiframe'); if (f) f.src = url; return false; }
function OpenPage(url, name) { window.open(url, name); }
function PrintTEReport(view, page) { window.open('wbfrmPrintTC2.aspx', 'PrintTC'); return false; }
function PrintELReport(kind) { window.open(kind == 'EL2' ? 'wbfrmPrintEL2.aspx' : 'wbfrmPrintEL.aspx', 'PrintEL'); return false; }
function selectAllChk(hdr, name, grid) {
    var on = document.getElementById(hdr).checked, a = document.getElementById(grid).getElementsByTagName('input');
    for (var i = 0; i < a.length; i++) if (a[i].id.indexOf(name) >= 0) a[i].checked = on;
}
function PickListItem(id) {
    var m = /[?&]reqtextbxName=([^&]*)/i.exec(location.search), b = window.opener.document.getElementById(decodeURIComponent(m[1]));
    b.value = id; window.close();
}
