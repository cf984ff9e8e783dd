// Project pages (Project, ProjectClone, ProjectControl2): the client functions their code-behind attaches.

function prj_el(id) { return document.getElementById(id); }

// An amount box: blank becomes 0; anything but a number of 0 or more is refused (the server reads it with Val
// and refuses a negative contract amount).
function prj_amount(box) {
    if (!box) return true;
    var v = box.value.replace(/^\s+|\s+$/g, '');
    if (v == '') { box.value = '0'; return true; }
    if (isNaN(v) || parseFloat(v) < 0) {
        alert('Please enter an amount of 0 or more.');
        box.value = '0';
        return false;
    }
    return true;
}
function contractAmt() { return prj_amount(prj_el('txtContractAmt')); }
function laborAmt() { return prj_amount(prj_el('txtLaborAmt')); }
function expenseAmt() { return prj_amount(prj_el('txtExpAmt')); }
function ValidRetainer(box) { return prj_amount(box); }

// The settlement percentage: a number from 0 to 100.
function SettelementAmt() {
    var box = prj_el('txtProjectSettelementAmt');
    if (!prj_amount(box)) return false;
    if (parseFloat(box.value) > 100) {
        alert('Please enter a percentage from 0 to 100.');
        box.value = '0';
        return false;
    }
    return true;
}

// Recurring contracts have no settlement amount (the server hides the box and its label alike).
function settlementVis() {
    var type = prj_el('cmbContractType'), show = !type || type.value != 'Recurring';
    var ids = ['txtProjectSettelementAmt', 'lblProjSettelement'];
    for (var i = 0; i < ids.length; i++) if (prj_el(ids[i])) prj_el(ids[i]).style.display = show ? '' : 'none';
}

// A Main project cannot itself be a phase of another (the server disables the same two controls).
function StatusMain() {
    var status = prj_el('cmbStatus'), main = status && status.value == 'Main';
    var ids = ['chkProjectIsPhase', 'txtProjPhase'];
    for (var i = 0; i < ids.length; i++) if (prj_el(ids[i])) prj_el(ids[i]).disabled = main;
}

// Naming a main project makes this project its phase; clearing it undoes that.
function setphase() {
    var parent = prj_el('txtProjPhase'), chk = prj_el('chkProjectIsPhase');
    if (parent && chk) chk.checked = parent.value.replace(/^\s+|\s+$/g, '') != '';
}

// Update with another client than the project's (txtTemp holds the stored one): the user's answer goes into
// HiddenField1 before the postback, as the client box's own confirm does.
function chkclient() {
    var client = prj_el('txtClientAjax'), stored = prj_el('txtTemp'), answer = prj_el('HiddenField1');
    if (client && stored && answer && stored.value != '' && client.value != stored.value)
        answer.value = confirm('You have associated a new client to an existing project. Would you like to update previous invoices and payments and assign them to this new client?');
}

// Clone: the new project ID is code:phase, as the server builds it.
function getValue() {
    var id = prj_el('txtCloneID'), code = prj_el('txtCloneCode'), phase = prj_el('txtClonePhase');
    if (id && code && phase) id.value = code.value + ':' + phase.value;
}
function getValue2() { getValue(); }

// Project control 2: values for the list windows' query strings.
function returnValue(id) { var box = prj_el(id); return box ? encodeURIComponent(box.value) : ''; }
// PC: whether the lists follow project control; this page is project control's own.
function returnPCVal() { return 'True'; }
