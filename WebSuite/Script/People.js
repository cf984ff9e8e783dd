// Client scripts of the client, contact, employee and vendor pages (the shared ones are in General.js).

// Clone pages: the record to clone from must be named before saving.
function chkEmptyTxt(id) {
    var b = document.getElementById(id);
    if (b && b.value.replace(/^\s+|\s+$/g, '') == '') { alert('Please enter the ID of the record to clone.'); b.focus(); return false; }
    return true;
}
// Client contact: ticking "main contact" tells the update (Hidden1 = 1) to make this contact the client's main contact.
function chkclientContactIsMain() {
    document.getElementById('Hidden1').value = document.getElementById('chkCliMainContact').checked ? 1 : 0;
}
// Employee and vendor: the overhead multiplier is a positive number; left empty or 0 it is 1 again.
function chkOverHeadMult(id) {
    var b = document.getElementById(id), n = parseFloat(b.value);
    if (isNaN(n) || n <= 0) b.value = '1';
}
// Web address box: on leaving it the address is checked; a double click or Enter opens it (http:// added when
// missing), and an e-mail address there opens the mail program.
function ValidateUrl(box, open) {
    var v = box.value.replace(/^\s+|\s+$/g, '');
    if (v == '') return true;
    if (/\s/.test(v) || v.indexOf('.') < 0) { alert('Please enter a valid web address.'); return false; }
    if (open) {
        if (v.indexOf('@') > 0 && !/^\w+:\/\//.test(v)) window.location.href = 'mailto:' + v;
        else window.open(/^\w+:\/\//.test(v) ? v : 'http://' + v);
    }
    return true;
}
function OpenURL(box, e) {
    if ((e.which || e.keyCode) != 13) return true;
    ValidateUrl(box, true);
    return false;
}
