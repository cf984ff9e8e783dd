// Settings pages (GlobalSettings.aspx, WebiSettings.aspx, UserManagement.aspx) and the report viewer
// (WebiReports/Report_View.aspx).

// Maximum records: a whole number, or the box is emptied (the save then keeps the stored number).
function IsValidNo(box) {
    if (box.value == '' || /^\d+$/.test(box.value)) return true;
    alert('Please enter a whole number.');
    box.value = '';
    box.focus();
    return false;
}

// Actual and billable hours: one of the two stays shown on the timecards (false cancels the click).
function chkHrs() {
    if (document.getElementById('ichkShowAHrs').checked || document.getElementById('ichkShowBHrs').checked) return true;
    alert('Show actual hours or billable hours, or both.');
    return false;
}

// Benefit activities (vacation, sick, holiday, comp time): each its own activity. A click keeps the
// list's value; a change to an activity another benefit has already is refused and the value put back.
var benefitLists = ['ddVacationTime', 'ddSickTime', 'ddHolidayTime', 'ddCompTime'], benefitKept = {};
function benefitVal(id) { benefitKept[id] = document.getElementById(id).value; return true; }
function benefitLst(id) {
    var list = document.getElementById(id);
    for (var i = 0; i < benefitLists.length; i++) {
        if (benefitLists[i] != id && document.getElementById(benefitLists[i]).value == list.value) {
            alert('This activity is already chosen for another benefit.');
            if (benefitKept[id] != null) list.value = benefitKept[id];
            return false;
        }
    }
    return benefitVal(id);
}
function VacVal() { return benefitVal('ddVacationTime'); }
function Vaclst() { return benefitLst('ddVacationTime'); }
function SickVal() { return benefitVal('ddSickTime'); }
function Sicklst() { return benefitLst('ddSickTime'); }
function HoliVal() { return benefitVal('ddHolidayTime'); }
function Holilst() { return benefitLst('ddHolidayTime'); }
function CompVal() { return benefitVal('ddCompTime'); }
function Complst() { return benefitLst('ddCompTime'); }

// Web users: a tick takes one of the licences available, an untick gives it back; none left refuses the tick.
function chkWebUser(id) {
    var box = document.getElementById(id), used = document.getElementById('itxtNoOfAssignedUsers'), free = document.getElementById('itxtNoOfAvailableLicense');
    if (box.checked && Number(free.value) <= 0) {
        alert('No web user licence is available.');
        box.checked = false;
        return false;
    }
    var step = box.checked ? 1 : -1;
    used.value = Number(used.value) + step;
    free.value = Number(free.value) - step;
    return true;
}

// Report viewer: prints the report shown.
function PrintReport() { window.print(); }
