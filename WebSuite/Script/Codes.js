// Client functions of the codes, fee schedule and chart of accounts pages (General.js holds the shared ones).

// A fee schedule line is for one entry (its box) or a group (its list). Choosing one (onchange) empties the
// other and locks it: a box is made read-only (it still posts, empty), a list disabled; the further boxes
// named (Disable(2, 'txtEmp', rate boxes)) held the employee's rates and are emptied too.
function Disable(n, id) {
    for (var i = 1; i < arguments.length; i++) {
        var c = document.getElementById(arguments[i]);
        if (!c) continue;
        Clear(arguments[i]);
        if (i == 1) { if (c.tagName == 'SELECT') c.disabled = true; else c.readOnly = true; }
    }
}
// Focusing the entry box (onfocus) unlocks it and its group list, so the choice can be changed.
function Change(box, listId) {
    var l = document.getElementById(listId);
    box.readOnly = false;
    if (l) l.disabled = false;
}
// Expense markup: a percent, or $ and an amount the server turns into a percent; anything else is refused.
function markupValid(box) {
    if (!gf_IsNumber(box.value.replace(/^\s*\$/, ''))) box.value = gs_FocusedValue;
}
// Expense cost: a number is shown with the page's expense decimals (places), anything else is refused.
function RatesEditedExpenseCost(id, places) {
    var b = document.getElementById(id);
    if (!b) return;
    RatesEdited(id);
    if (b.value.replace(/\s/g, '') != '') b.value = Number(b.value).toFixed(parseInt(places, 10));
}
// A text box that takes at most max characters.
function textLimit(box, max) {
    if (box.value.length > max) box.value = box.value.substring(0, max);
}
