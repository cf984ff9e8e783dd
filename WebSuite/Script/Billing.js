// Client functions that the billing pages' code-behind attaches to links, boxes and buttons (bill review, invoice
// review, the time and expense details, the write-up page and payments). Pages load Script/General.js beside it.
function showBillingPages(id, url) { document.getElementById('ifrmBilling').src = url; return false; }
function ShowMemo() { window.open('IRMemo.aspx', 'IRMemo', 'width=500,height=400'); }
function selectAll(id) {
    var on = document.getElementById(id).checked, els = document.getElementsByTagName('input');
    for (var i = 0; i < els.length; i++) if (els[i].type == 'checkbox' && els[i].id.indexOf('chkSelect') >= 0) els[i].checked = on;
}
function num(v) { v = parseFloat(String(v).replace(/[^0-9.\-]/g, '')); return isNaN(v) ? 0 : v; }
function bEl(id) { return document.getElementById(id); }
function bVal(id) { var e = bEl(id); return e ? e.value : ''; }
function bIsNumber(v) { v = String(v).replace(/[$,\s]/g, ''); return v != '' && !isNaN(Number(v)); }
// Amounts are rounded to the decimal places the page was given (txtDecPlaces), 2 when it has none.
function bRound(v) { var d = parseInt(bVal('txtDecPlaces'), 10); return Number(v.toFixed(isNaN(d) ? 2 : d)); }
// Grid rows: a control's id ends with its name (and a "_0" here); bRowId gives the id of another control of its row,
// bBoxes the check boxes of that name in all rows.
function bRowId(id, from, to) { return id.replace(new RegExp(from + '(?=(_\\d+)?$)'), to); }
function bBoxes(name) {
    var r = [], els = document.getElementsByTagName('input'), re = new RegExp(name + '(_\\d+)?$');
    for (var i = 0; i < els.length; i++) if (els[i].type == 'checkbox' && re.test(els[i].id)) r.push(els[i]);
    return r;
}

// Bill review: the boxes of the selected bill. The server takes the net bill as posted (txtNetBill), so a changed
// tax moves it up by as much, a changed retainer or discount down; a box left blank counts 0 and one that holds no
// number gets back the value it had when entered (Focused keeps it). The retainer applied comes from the project's
// retainer first and then the client's (txtClientRetApplied, as the bill was made), never more than both hold.
var gs_BillSigns = { txtMST: 1, txtMET: 1, txtRetainer: -1, txtDiscount: -1 };
function BillEdited(id) {
    var b = bEl(id), was = typeof gs_FocusedValue == 'string' ? gs_FocusedValue : b.defaultValue;
    if (b.value.replace(/\s/g, '') == '') b.value = '0';
    if (!bIsNumber(b.value)) { alert('Please enter a number.'); b.value = was; return; }
    if (id == 'txtRetainer') {
        var cra = num(bVal('txtClientRetApplied')), proj = num(bVal('txtRetAvail')) + num(was) - cra, cli = num(bVal('txtClientRetAvail')) + cra;
        if (num(b.value) > proj + cli) { alert('The retainer available is ' + bRound(proj + cli) + '.'); b.value = was; return; }
        cra = bRound(Math.max(num(b.value) - proj, 0));
        bEl('txtClientRetApplied').value = cra;
        bEl('txtRetAvail').value = bRound(proj - (num(b.value) - cra));
        bEl('txtClientRetAvail').value = bRound(cli - cra);
    }
    if (gs_BillSigns[id]) bEl('txtNetBill').value = bRound(num(bVal('txtNetBill')) + gs_BillSigns[id] * (num(b.value) - num(was)));
    if (typeof gs_FocusedValue == 'string') gs_FocusedValue = b.value;
}
// The final bill of a contract: the rest of the contract amount (contract less what was billed for services) at
// 100% complete, its main service tax (up to the tax ceiling) and the write-up factor that brings the time to it.
function GetFinalBill() {
    var contract = num(bVal('txtContractAmount'));
    if (bVal('txtNetBill') == '' || !(contract > 0)) { alert('Select a bill of a project with a contract amount.'); return; }
    var svc = bRound(contract - num(bVal('txtServiceAmtBilledtoDate')));
    var mst = bRound((svc + num(bVal('txtServiceTaxAmt'))) * num(bVal('txtMainServiceTax')) / 100), ceil = num(bVal('txtMSTCeil'));
    if (ceil > 0 && mst > ceil) mst = ceil;
    bEl('txtNetBill').value = bRound(num(bVal('txtNetBill')) + svc - num(bVal('txtServiceAmt')) + mst - num(bVal('txtMST')));
    bEl('txtServiceAmt').value = svc;
    bEl('txtMST').value = mst;
    bEl('txtPerComplete').value = 100;
    var actual = num(bVal('txtActualServiceAmt'));
    bEl('txtWUD').value = actual > 0 ? svc / actual : 1;
}
// Process: a single bill must be selected first (joint invoices are ticked instead) and its amounts be numbers.
function validateProcess() {
    var j = bEl('chkJointInvoice');
    if (j && j.checked) return true;
    if (bVal('txtNetBill') == '') { alert('Nothing Selected.'); return false; }
    var ids = ['txtNetBill', 'txtDiscount', 'txtRetainer', 'txtMST', 'txtMET', 'txtPerComplete'];
    for (var i = 0; i < ids.length; i++) if (bEl(ids[i]) && !bIsNumber(bVal(ids[i]))) { alert('Please enter a number.'); bEl(ids[i]).focus(); return false; }
    return true;
}
// Invoice numbers (bill review's box, invoice review's grid boxes): a number can't be blank and holds at most 12
// characters, as the server keeps them; a blank one gets back the number it had.
var gs_InvNoFocused = null;
function txtBoxFocused(id) { gs_InvNoFocused = bEl(id).value; }
function txtIsValidInvNo(box) {
    var b = typeof box == 'string' ? bEl(box) : box;
    b.value = b.value.replace(/^\s+|\s+$/g, '').substring(0, 12);
    if (b.value == '') { alert('Invoice number cannot be blank.'); b.value = gs_InvNoFocused !== null ? gs_InvNoFocused : b.defaultValue; }
    gs_InvNoFocused = null;
}
// The bill's memo drops the characters the invoice memo refuses (as the invoice memo page does).
function MemoOnChange(box) { RemoveInvalidChrs(box); }
// Joint invoices: the ticked bills share one invoice number. A bill ticked gets the number of the other ticked bills,
// or the next invoice number (the last one, lblInvNum, with its number in braces counted up); one unticked loses it.
function bNextInvNo() {
    return bVal('lblInvNum').replace(/\{(\d*)\}/, function (m, n) {
        var s = String((parseInt(n, 10) || 0) + 1);
        while (s.length < n.length) s = '0' + s;
        return s;
    });
}
function fillJointInvNos(chkId) {
    var box = bEl(bRowId(chkId, 'chkJoint', 'txtJInvNo')), all = bBoxes('chkJoint'), n = '';
    if (!bEl(chkId).checked) { box.value = ''; return; }
    for (var i = 0; i < all.length && n == ''; i++) if (all[i].id != chkId && all[i].checked) n = bVal(bRowId(all[i].id, 'chkJoint', 'txtJInvNo'));
    box.value = n != '' ? n : bNextInvNo();
}
// A number typed for a ticked bill becomes the number of all ticked bills.
function setSameJointInvNos(txtId) {
    var chk = bEl(bRowId(txtId, 'txtJInvNo', 'chkJoint')), all = bBoxes('chkJoint');
    if (!chk || !chk.checked) return;
    for (var i = 0; i < all.length; i++) if (all[i].checked) bEl(bRowId(all[i].id, 'chkJoint', 'txtJInvNo')).value = bVal(txtId);
}

// Time and expense details: an entry is either excluded from the bill or marked billed, not both.
function toggleExcludeCheckBox(id, grid) { if (bEl(id).checked) bEl(bRowId(id, 'chkExclude', 'chkMarkBilled')).checked = false; }
function toggleBillCheckBox(id, grid) { if (bEl(id).checked) bEl(bRowId(id, 'chkMarkBilled', 'chkExclude')).checked = false; }

// Payments: the amount applied to each ticked invoice (txtAmntApp) and its late fee (txtLateFeeApp) are taken from the
// payment (txtAmount); what is left (txtrem) is saved as a retainer.
function calculate() {
    var els = document.getElementsByTagName('input'), sum = 0;
    for (var i = 0; i < els.length; i++) if (/(txtAmntApp|txtLateFeeApp)(_\d+)?$/.test(els[i].id)) sum += num(els[i].value);
    bEl('txtrem').value = bRound(num(bVal('txtAmount')) - sum);
}
function fillRemainder() { calculate(); }
// Ticking an invoice applies what is left of the payment to it, up to its balance; unticking takes it off.
function CheckApplyPayment(chkId, balance, remaining, amtId, feeId) {
    if (bEl(chkId).checked) bEl(amtId).value = bRound(Math.max(Math.min(num(balance), num(remaining)), 0));
    else { bEl(amtId).value = 0; bEl(feeId).value = 0; }
    calculate();
}
// Auto apply: the payment pays the listed invoices in their order, each up to its balance (the grid's Balance
// column), until it is used up; unticked, no invoice is paid.
function AutoApply() {
    var on = bEl('chkAutoApply').checked, left = num(bVal('txtAmount')), all = bBoxes('chkSelInv');
    for (var i = 0; i < all.length; i++) {
        var row = all[i];
        while (row.tagName != 'TR') row = row.parentNode;
        var a = on ? bRound(Math.max(Math.min(num(row.cells[8].textContent), left), 0)) : 0;
        all[i].checked = a > 0;
        bEl(bRowId(all[i].id, 'chkSelInv', 'txtAmntApp')).value = a;
        left -= a;
    }
    calculate();
}
// A payment made from the retainer can't be recorded as a retainer; one recorded as a retainer pays no invoice.
function UseRetainer() {
    var m = bEl('ddPayMethod'), r = bEl('chkApplyRet'), use = m.options[m.selectedIndex].text.toUpperCase() == 'USE RETAINER';
    if (use) r.checked = false;
    r.disabled = use;
    if (r.checked) { bEl('chkAutoApply').checked = false; AutoApply(); }
}
function SavePayment() {
    if (!bIsNumber(bVal('txtAmount'))) { alert('Please enter the payment amount.'); return false; }
    if (!bEl('chkApplyRet').checked && num(bVal('txtrem')) < 0) { alert('The amounts applied are more than the payment.'); return false; }
    return true;
}
function DeletePayment() { return confirm('Delete the selected payment?'); }
// An earlier reference or memo clicked in its list is put into the box.
function ListBoxSelect(listId, boxId) {
    var l = bEl(listId);
    if (l.selectedIndex >= 0) bEl(boxId).value = l.options[l.selectedIndex].text;
}
// Leaving the client/invoice or project box closes its type-ahead list.
function onclicklist2() { hideListbox('lstMatch'); }
