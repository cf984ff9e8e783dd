// Client functions the time and expense pages call (plain versions).
function showTEPages(id, url) { var f = document.getElementById('objiframe'); if (f) f.src = url; return false; }
// wbfrmPrintTC2 prints the week view's rows for Source=WeekView, SimpleTE's for SimpleTE, else the sheet view's.
function PrintTEReport(view, page) { window.open('wbfrmPrintTC2.aspx?Source=' + view, 'PrintTC'); return false; }
function PrintELReport(kind) { window.open(kind == 'EL2' ? 'wbfrmPrintEL2.aspx' : 'wbfrmPrintEL.aspx', 'PrintEL'); return false; }
function selectAllChk(hdr, name, grid) {
    var on = document.getElementById(hdr).checked, a = document.getElementById(grid).getElementsByTagName('input');
    for (var i = 0; i < a.length; i++) if (a[i].id.indexOf(name) >= 0) a[i].checked = on;
}
function PickListItem(id) {
    var m = /[?&]reqtextbxName=([^&]*)/i.exec(location.search), b = window.opener.document.getElementById(decodeURIComponent(m[1]));
    b.value = id; window.close();
}

function teEl(id) { return document.getElementById(id); }
function teNum(id) { var e = teEl(id), v = e ? parseFloat(e.value) : 0; return isNaN(v) ? 0 : v; }
function FindScreen() { window.open('../Wbfrm_Find.aspx', 'FindScreen', 'status=1,top=20,left=70,toolbar=0,width=589,height=500,scrollbars=1,resizable=1'); }
// A box that must hold a number is cleared (with a message) when it holds something else.
function validateNumbers(box) {
    if (box.value.replace(/\s/g, '') != '' && isNaN(Number(box.value))) { alert('Please enter a number.'); box.value = ''; return false; }
    return true;
}
function checklength(box, max) {
    if (box.value.length > Number(max)) { alert('This field holds at most ' + max + ' characters; the rest is cut off.'); box.value = box.value.substring(0, Number(max)); }
}

// Timecards: hours from the start and stop times; a blank hours box takes the other's value, as the save does.
function teMinutes(dd) {
    var m = /(\d+):(\d+)\s*([AaPp])?/.exec(dd.options[dd.selectedIndex].text), h = Number(m[1]) % 24;
    if (m[3] && m[3].toUpperCase() == 'P' && h < 12) h += 12;
    if (m[3] && m[3].toUpperCase() == 'A' && h == 12) h = 0;
    return h * 60 + Number(m[2]);
}
function calculatetime() {
    var mins = teMinutes(teEl('ddStopTime')) - teMinutes(teEl('ddStartTime'));
    if (mins < 0) mins += 24 * 60;
    var hrs = String(Math.round(mins / 60 * 100) / 100);
    if (teEl('txtaHours')) teEl('txtaHours').value = hrs;
    if (teEl('txtTEHours')) teEl('txtTEHours').value = hrs;
}
function ChangeAHrs() { var a = teEl('txtaHours'), b = teEl('txtTEHours'); if (validateNumbers(a) && b && b.value == '') b.value = a.value; }
function ChangeBHrs() { var a = teEl('txtaHours'), b = teEl('txtTEHours'); if (validateNumbers(b) && a && a.value == '') a.value = b.value; }
// The week view shows (and prints) the employee or project typed; wait for the type-ahead to fill the box.
function cmbEmpProj_onchange() { setTimeout(function () { if (teEl('cmdRefresh')) teEl('cmdRefresh').click(); }, 0); }

// Expense log: amount = units x cost x (1 + markup%) x (1 + taxes%), as the save computes it.
function CheckOverFlow(box) {
    var v = Number(box.value);
    if (isNaN(v) || Math.abs(v) > 7.9228162514264337593543950335e28) { alert('Value is too large or not a number for this field.'); box.value = ''; return false; }
    return true;
}
function calcAmount(id) {
    if (id && !CheckOverFlow(teEl(id))) return;
    var amt = teNum('txtUnits') * teNum('txtCost') * (1 + teNum('txtMU') / 100) * (1 + (teNum('txtELTax1') + teNum('txtELTax2') + teNum('txtELTax3')) / 100);
    var dec = teEl('txtDecPlaces') ? Number(teEl('txtDecPlaces').value) || 0 : 2;
    teEl('txtchgAmt').value = amt.toFixed(dec);
}
function catchTab(e) { if (e.keyCode == 9) calcAmount('txtMU'); }
// A paid expense is reimbursable and its reimbursable tick can't change; an expense not reimbursable is not paid.
function isPaid() { var p = teEl('chkPaid'), r = teEl('chkReimb'); if (p.checked) r.checked = true; r.disabled = p.checked; }
function isReimb() { var p = teEl('chkPaid'), r = teEl('chkReimb'); if (!r.checked && p) p.checked = false; }
// The memo callback answers "true" when the expense code has a standard memo; the update's confirm reads Hidden1.
function ReceiveServerData(arg, context) { teEl('Hidden1').value = arg; }

// Submit form: the employee list serves "Submit to" only.
function EnableRB() { teEl('cmbEmp').disabled = !teEl('rbSubmitTo').checked; }

// Simple timesheet: txtHiddenIsDirty holds '1' while the sheet has unsaved changes.
var steCell = null, steSaving = false;
function teSetDirty(v) { if (teEl('txtHiddenIsDirty')) teEl('txtHiddenIsDirty').value = v; }
// A sheet cell's boxes are found by name (gridTESimple$ctl02$H3); the rendered ids carry a row suffix.
function teHoursBox(tr, i) {
    var a = tr.getElementsByTagName('input');
    for (var k = 0; k < a.length; k++) { var m = /\$H(\d)$/.exec(a[k].name); if (m && m[1] == i) return a[k]; }
    return null;
}
function teMemoBox(h) { return document.getElementsByName(h.name.replace(/H(\d)$/, 'TEMemo$1'))[0]; }
function teShowMemo(on) { if (teEl('pnlMemo')) teEl('pnlMemo').style.visibility = on ? 'visible' : 'hidden'; }
function SimpleTEOnFocus(box) {
    box.select();
    if (!/\$H\d$/.test(box.name)) return;
    steCell = box;
    if (teEl('chkShowMemo') && teEl('chkShowMemo').checked) { teEl('txtMemo').value = teMemoBox(box).value; teShowMemo(true); }
}
function SimpleTEOnChange(box) {
    teSetDirty('1');
    // The server reloads the project's activities when a row's project box posts back with the project id.
    if (/\$txtProjectID$/.test(box.name) && box.value != '') setTimeout(function () { __doPostBack(box.id, box.value); }, 0);
}
// Row totals (last column), day totals and the week total (footer), as the sheet shows them after a refresh.
function SimpleTEOnBlur(box) {
    var rows = teEl('gridTESimple').rows, week = 0, day = [0, 0, 0, 0, 0, 0, 0], foot = rows[rows.length - 1];
    for (var r = 0; r < rows.length; r++) {
        var sum = 0, any = false;
        for (var i = 0; i < 7; i++) { var h = teHoursBox(rows[r], i); if (h) { any = true; var v = parseFloat(h.value) || 0; sum += v; day[i] += v; } }
        if (any) { rows[r].cells[10].innerHTML = String(Math.round(sum * 100) / 100); week += sum; }
    }
    for (var d = 0; d < 7; d++) foot.cells[d + 3].innerHTML = String(Math.round(day[d] * 100) / 100);
    foot.cells[10].innerHTML = week.toFixed(2);
}
// Up and down arrows move to the same day in the row above or below.
function SimpleTEHrsOnKeyUp(box, e) {
    if (e.keyCode != 38 && e.keyCode != 40) return;
    var tr = box.parentNode; while (tr.tagName != 'TR') tr = tr.parentNode;
    var to = teEl('gridTESimple').rows[tr.rowIndex + (e.keyCode == 40 ? 1 : -1)], h = to ? teHoursBox(to, /H(\d)$/.exec(box.name)[1]) : null;
    if (h) h.focus();
}
function BQOnBlur(box) { checklength(box, 100); }
// Leaving the sheet with unsaved changes asks to save them first; the server saves on the argument 'Save'.
function BeforePostBack(btn) {
    if (!teEl('txtHiddenIsDirty') || teEl('txtHiddenIsDirty').value != '1') return true;
    teSetDirty('');
    if (!confirm('Save the changes to this time sheet?')) return true;
    __doPostBack(btn.name || btn.id, 'Save');
    return false;
}
function chkOnClick(btn) { return BeforePostBack(btn); }
function DisableSave() { if (steSaving) return false; steSaving = true; teSetDirty(''); return true; }
function txtMemoOnFocus(box) { teShowMemo(true); }
function txtMemoOnChange(box) { if (steCell) { teMemoBox(steCell).value = box.value; teSetDirty('1'); } }
function txtMemoOnBlur(box) { teShowMemo(false); }
