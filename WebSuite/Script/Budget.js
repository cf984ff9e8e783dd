// Budget and estimate pages (and converting a budget to an estimate): the client functions their code-behind attaches.

// Budget and estimate line boxes: a blank box becomes 0, as the server turns it before saving, and a number
// is rounded to the page's decimal places (txtDecPlaces).
function bgt_number(id) {
    var box = typeof id == 'string' ? document.getElementById(id) : id;
    if (!box) return;
    var v = box.value.replace(/^\s+|\s+$/g, ''), places = document.getElementById('txtDecPlaces');
    if (v == '') { box.value = '0'; return; }
    if (!isNaN(v) && places && places.value != '' && !isNaN(places.value)) box.value = parseFloat(parseFloat(v).toFixed(parseInt(places.value, 10)));
}
// The activity line's hours and rate (the blurred box when the page hands it over).
function amount(box) {
    if (box) { bgt_number(box); return; }
    bgt_number('txtHrs'); bgt_number('txtRate');
}
// The expense line's units, cost, markup and taxes.
function totalcost() {
    var ids = ['txtUnit', 'txtCost', 'txtMU', 'txtTax1', 'txtTax2', 'txtTax3'];
    for (var i = 0; i < ids.length; i++) bgt_number(ids[i]);
}

// Converting a budget to an estimate: a markup box keeps only what the server's Val reads as a number.
function validate(id) {
    var box = document.getElementById(id);
    if (box && /[^0-9.]/.test(box.value)) box.value = box.value.replace(/[^0-9.]/g, '');
}
