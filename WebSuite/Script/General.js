// Client functions that the pages' markup and code-behind attributes call.
function OpenCustomizedPage(url, name, features) {
    var w = window.open(url, name, features);
    if (w) w.focus();
    return false;
}
function DisplayHelp(page, inHelpFolder) {
    var url = (inHelpFolder === true || inHelpFolder === 1) ? 'WebiHelp/' + page.replace(/^\//, '') : page;
    var w = window.open(url, 'Help', 'status=1,toolbar=0,scrollbars=1,resizable=1');
    if (w) w.focus();
}
function showNavigator(link, url) {
    var f = document.getElementById('ifrmNavigator');
    if (f) f.src = url.replace(/^[\\\/]/, ''); else window.location = url;
    return false;
}
function setBackgroungImage(id, img) {
    var e = document.getElementById(id);
    if (e) e.style.backgroundImage = 'url(' + img + ')';
}
function btn_onmouseover(btn, img) { btn.src = img; }
function btn_onmouseout(btn, img) { btn.src = img; }
function OpenTabbedPage(url, name, panel) {
    var w = window.open(url + '?tabname=' + panel, name, 'status=1,toolbar=0,scrollbars=1,resizable=1');
    if (w) w.focus();
    return false;
}
function OpenPageFixed(url, name, width, height, scroll) {
    var w = window.open(url, name, 'status=1,toolbar=0,resizable=0,scrollbars=' + scroll + ',width=' + width + ',height=' + height);
    if (w) w.focus();
    return false;
}
function showManagementExpPages(link, url) {
    var f = document.getElementById('ifrmExplorer');
    if (f) f.src = url; else window.location = url;
    return false;
}
function popitup(url) { var w = window.open(url, 'popitup', 'status=0,scrollbars=1,resizable=1,width=470,height=580'); if (w) w.focus(); return false; }
function showListExplorerPages(id, url) { var f = document.getElementById('objiframe'); if (f) f.src = url; return false; }
// The site's root URL, from this script's own address (pages load it from the root or a subfolder).
var gs_SiteRoot = (function () {
    var s = document.getElementsByTagName('script');
    for (var i = 0; i < s.length; i++) if (/Script\/General\.js/i.test(s[i].src)) return s[i].src.replace(/Script\/General\.js.*$/i, '');
})();
// Logout links of the tab and explorer windows: the main page's Logout (wbFrmMain's lnkLogout) ends the session and
// shows the login page; the link's own postback is not sent.
function Logout() {
    var e = window.event;
    if (e && e.preventDefault) e.preventDefault();
    var f = document.createElement('form');
    f.method = 'post'; f.action = gs_SiteRoot + 'wbFrmMain.aspx'; f.target = '_top';
    f.innerHTML = '<input type="hidden" name="__EVENTTARGET" value="lnkLogout"><input type="hidden" name="__EVENTARGUMENT" value="">';
    document.body.appendChild(f);
    f.submit();
}
// Close buttons (after their server-side close) and the navigators' Logout images: a page in a window of its own
// (or in a frame of one) closes that window; in the main window, whose navigators call it, it logs out.
function LogoutNavigator() {
    if (window.top.document.getElementById('ifrmNavigator')) Logout(); else window.top.close();
}
function OpenPage(url, name) {
    var w = window.open(url, name, 'status=1,toolbar=0,scrollbars=1,resizable=1');
    if (w) w.focus();
}
// Popups (clone, new budget, new client...) call this on their opener after saving: the opener posts back and shows
// what was added.
function RefreshOpener() { document.forms[0].submit(); }
// Key filters (onkeypress, "return X(event)"): a key whose character is not allowed is refused; control keys pass.
function gf_KeyAllowed(e, re) {
    var c = e.which || e.keyCode;
    return c < 32 || e.ctrlKey || e.metaKey || re.test(String.fromCharCode(c));
}
// The literal characters of a custom mask (( ) - . :) may be typed into a masked box.
function NumericOnly(e) { return gf_KeyAllowed(e, /[0-9.\-]/); }
function AlphaNumericOnly(e) { return gf_KeyAllowed(e, /[A-Za-z0-9 ]/); }
function NumericPhoneOnly(e) { return gf_KeyAllowed(e, /[0-9()\-.: ]/); }
function AphabetsOnly(e) { return gf_KeyAllowed(e, /[A-Za-z()\-.: ]/); }
function AlphaNumericPhoneOnly(e) { return gf_KeyAllowed(e, /[A-Za-z0-9()\-.: ]/); }
function checkPhoneFax(e) { return gf_KeyAllowed(e, /[0-9()\-.+ ]/); }
// Characters that break the code's SQL, lists and scripts: quotes, brackets and the list separator.
function checkSpecialChar(box, e) { return gf_KeyAllowed(e, /[^'"\[\]|]/); }
function RemoveInvalidChrs(box) { var v = box.value.replace(/['"\[\]|]/g, ''); if (v != box.value) box.value = v; }
// A masked box (see gf_SetMaskAttributes) on leaving: the typed characters are laid into the mask, its literal
// characters ( ) - . : copied, as gf_FormatPhoneNumber2 does on the server.
function dFilter(e, box, mask, invalid) {
    var s = box.value.replace(/[()\-.: ]/g, ''), r = '', j = 0;
    if (s == '') return true;
    for (var i = 0; i < mask.length && j < s.length; i++) r += '()-.:'.indexOf(mask.charAt(i)) >= 0 ? mask.charAt(i) : s.charAt(j++);
    if (r.indexOf('(') >= 0 && r.indexOf(')') < 0) r += ')';
    box.value = r;
    return true;
}
function gf_IsNumber(v) { v = String(v).replace(/^\s+|\s+$/g, ''); return v == '' || !isNaN(Number(v)); }
// Number boxes: what is not part of a number is dropped as it is typed (onkeyup); a blank or a number is kept on
// leaving (onblur), anything else is refused.
function ValidateForNumerical(id) {
    var b = document.getElementById(id), v = b.value.replace(/[^0-9.\-]/g, '');
    if (v != b.value) b.value = v;
    return true;
}
function IsNumeric2(box) {
    if (gf_IsNumber(box.value)) return true;
    alert('Please enter a number.');
    box.value = '';
    return false;
}
// Rate boxes: Focused keeps the value a box had when it got the focus, RatesEdited puts it back if what was typed
// is not a number.
var gs_FocusedValue = '';
function Focused(box) { gs_FocusedValue = box.value; }
function RatesEdited(id) { var b = document.getElementById(id); if (b && !gf_IsNumber(b.value)) b.value = gs_FocusedValue; }
// E-mail boxes: a filled box must hold an address; a double click (validateEmail(this,true)) or Enter
// (OpenDefaultEmailClient) opens the mail program with it.
function validateEmail(box, open) {
    var v = box.value.replace(/^\s+|\s+$/g, '');
    if (v == '') return true;
    if (!/^[^@\s]+@[^@\s]+\.[^@\s]+$/.test(v)) { alert('Please enter a valid e-mail address.'); return false; }
    if (open) window.location.href = 'mailto:' + v;
    return true;
}
function OpenDefaultEmailClient(box, e) {
    if ((e.which || e.keyCode) != 13) return true;
    validateEmail(box, true);
    return false;
}
// Clears the other of two alternative fields (a box or a list) when one is changed.
function Clear(id) { var c = document.getElementById(id); if (!c) return; if (c.tagName == 'SELECT') c.selectedIndex = 0; else c.value = ''; }
// Date lists (day, month, year dropdowns): validateDates2 keeps the day within the chosen month; ChangeDate2 sets
// them to today, the day before or the day after ('today', 'previous', 'next').
function gf_SelectNumber(l, n) {
    for (var i = 0; i < l.options.length; i++) if (parseInt(l.options[i].value, 10) == n) { l.selectedIndex = i; return; }
}
function validateDates2(day, month, year) {
    var d = document.getElementById(day), m = parseInt(document.getElementById(month).value, 10), y = parseInt(document.getElementById(year).value, 10);
    if (isNaN(m) || isNaN(y) || isNaN(parseInt(d.value, 10))) return;
    var last = new Date(y, m, 0).getDate();
    if (parseInt(d.value, 10) > last) gf_SelectNumber(d, last);
}
function ChangeDate2(day, month, year, how) {
    var d = document.getElementById(day), m = document.getElementById(month), y = document.getElementById(year), t = new Date();
    if (how != 'today') {
        t = new Date(parseInt(y.value, 10), parseInt(m.value, 10) - 1, parseInt(d.value, 10));
        if (isNaN(t.getTime())) t = new Date();
        t.setDate(t.getDate() + (how == 'next' ? 1 : -1));
    }
    gf_SelectNumber(y, t.getFullYear()); gf_SelectNumber(m, t.getMonth() + 1); gf_SelectNumber(d, t.getDate());
}
// Tabbed forms: each switch shows its panel and hides the page's other panels. Client passes its panels' IDs
// (general, accounts, other); the others' panels, by page:
var gs_TabPanels = {
    project: { General: 'Panel1', Billing: 'Panel2', Account: 'Panel3', Options: 'Panel4' },
    employee: { General: 'Panel2', RateAllowance: 'Panel3', Tax: 'Panel4', Detail: 'Panel5' },
    vendor: { General: 'Panel2', RateAllowance: 'Panel3', Detail: 'Panel5' },
    globalsettings: { TE: 'pnlTE', Activity: 'pnlActivity', Template: 'pnlTemplate', Options: 'pnlOptions', Misc: 'pnlMisc', More: 'pnlMore', Mail: 'pnlMail' }
};
function gf_ShowPanel(name, ids) {
    var p = ids.length ? { General: ids[0], Account: ids[1], Other: ids[2] } : gs_TabPanels[location.pathname.replace(/^.*\/|\.aspx$/gi, '').toLowerCase()] || {};
    for (var k in p) { var e = document.getElementById(p[k]); if (e) e.style.display = k == name ? '' : 'none'; }
    return false;
}
function showGeneralPanel() { return gf_ShowPanel('General', arguments); }
function showAccountPanel() { return gf_ShowPanel('Account', arguments); }
function showOtherPanel() { return gf_ShowPanel('Other', arguments); }
function showBillingPanel() { return gf_ShowPanel('Billing', arguments); }
function showOptionsPanel() { return gf_ShowPanel('Options', arguments); }
function showDetailPanel() { return gf_ShowPanel('Detail', arguments); }
function showRateAllowancePanel() { return gf_ShowPanel('RateAllowance', arguments); }
function showTaxPanel() { return gf_ShowPanel('Tax', arguments); }
function showTEPanel() { return gf_ShowPanel('TE', arguments); }
function showActivityPanel() { return gf_ShowPanel('Activity', arguments); }
function showTemplatePanel() { return gf_ShowPanel('Template', arguments); }
function showMisc() { return gf_ShowPanel('Misc', arguments); }
function showMorePanel() { return gf_ShowPanel('More', arguments); }
function showMailPanel() { return gf_ShowPanel('Mail', arguments); }
// Find and results windows: a keyword row counts when its box holds a keyword; choosing a field searches that
// field (Selected Field); Close closes the window; Print prints the results.
function CheckMe() {
    for (var i = 1; i <= 5; i++) { var t = document.getElementById('txt_keyword' + i), c = document.getElementById('ckb_' + i); if (t && c) c.checked = t.value.replace(/^\s+|\s+$/g, '') != ''; }
}
function CheckMe_ddl() { var o = document.getElementById('chk_optall_1'); if (o) o.checked = true; }
function CloseMe() { window.close(); }
function PrintMe() { window.print(); }
// Type-ahead ID boxes. GetItems lists the entries of a Session list (filled by the page's code) that match the typed
// text in the page's lstMatch list beside the box, through AJAXEngine/GetItems.aspx. The list is named by the call,
// GetItems(box, event, 'SessionKey', matchAnywhere), or else found here by page and box; where the page has a view
// list (cmbViewBy) the box's list follows the chosen view. The text matches the start of an entry, or any part of it
// when the call says so or the page's "match by name" box (chkMatchByName) is ticked. Up/down keys move through the
// list; leaving the box (hideListbox / gf_HideListBox) or clicking an entry puts the chosen entry's ID into the box.
var gs_ItemLists = {
    tc1_ajax: { txtEmpProj: ['TcSVEmployeeTableAJAX', 'TcSVProjectTableAJAX', 'TcSVVendorTableAJAX'], txtEmpProj2: ['TcSVProjectTableAJAX', 'TcSVEmpVenTableAJAX', 'TcSVProjectTableAJAX'], txtActivity: 'TcSVActivityTableAJAX' },
    tc2: { txtEmpProj: ['TcWVEmployeeTableAJAX', 'TcWVProjectTableAJAX', 'TcWVVendorTableAJAX'], txtEmpProj2: ['TcWVProjectTableAJAX', 'TcWVEmpVenTableAJAX', 'TcWVProjectTableAJAX'], txtActivity: 'TcWVActivityTableAJAX' },
    el1: { txtEmpProj: ['ExpEmployeeTableAJAX', 'ExpProjectTableAJAX', 'ExpVendorTableAJAX'], txtEmpProj2: ['ExpProjectTableAJAX', 'ExpEmpVenTableAJAX', 'ExpProjectTableAJAX'], txtExpense: 'ExpenseTableAJAX' },
    simplete: { txtEmpProj: ['TcSTEmployeeTableAJAX', 'TcSTVendorTableAJAX'], txtProjectID: 'TcSTProjectTableAJAX', txtActivityID: 'TcSTActivityTableAJAX' },
    breview: { txtFrom: 'BRTableAjax', txtTo: 'BRTableAjax' },
    invreview: { txtProj: 'InvReviewProjectTableAJAX', txtPM: 'InvReviewEmployeeTableAJAX', txtClient: 'InvReviewClientTableAJAX', txtInvNo: 'InvReviewInvoiceTableAJAX' },
    budget: { txtEmp: 'BudgEmployeeTableAJAX', txtCreatedby: 'BudgEmployeeTableAJAX' },
    estimate: { txtact: 'EstActTableAJAX', txtExp: 'EstExpTableAJAX', txtcreatedby: 'EstEmployeeTableAJAX' },
    expensefeeschedule: { txtEmp: 'FeeSchSEmpTable', txtExp: 'FeeSchExpTable' },
    servicefeeschedule: { txtEmp: 'FeeSchSEmpTable', txtActivity: 'FeeSchActivityTable' },
    assign: { txtAssignFS: 'AssignTableAjax' },
    activitygroup: { txtcActivityIDGr: 'cActivityIDGroupTableAjax' },
    client: { txtcProjectID: 'cProjectTableAjax', txtcClientManager: 'cEmployeeTableAjax' },
    clientclone: { txtcClientID: 'cClientTableAjax' },
    clientcontact: { txtcClientID: 'cClientTableAjax' },
    clientcontactclone: { txtcClientConID: 'cClientConTableAjax' },
    clientgroup: { txtcClientIDGr: 'cClientIDGroupTableAjax' },
    employee: { txtMangr: 'EmpManagerData' },
    employeeclone: { txtEmpClone: 'EmpCloneData' },
    employeegroup: { txtEmpGrp: 'EmpGroupData' },
    vendorclone: { txtEmpClone: 'VendCloneData' },
    vendorgroup: { txtEmpGrp: 'VendGroupData' },
    projectclone: { txtProjClone: 'ProjCloneData' },
    projectgroup: { txtProjGrp: 'ProjGroupData' },
    projectaddnewclient: { txtMangr: 'AddClientManagerData' }
};
gs_ItemLists.tc1 = gs_ItemLists.tc1_ajax;
function gf_ItemKey(box, view) {
    var p = gs_ItemLists[location.pathname.replace(/^.*\/|\.aspx$/gi, '').toLowerCase()] || {}, k = p[box.id.replace(/^.*_(?=txt)|_\d+$/g, '')];
    if (k && typeof k != 'string') { var v = document.getElementById(view); k = k[v ? Math.max(v.selectedIndex, 0) : 0]; }
    return k;
}
function GetItems(box, a, b, c) {
    if (box && box.value === undefined) return gf_KeyAllowed(box, /[()&?9\-.:]/); // GetItems(event): a mask box takes the mask characters
    var e = typeof a == 'string' ? b : a, l = typeof a == 'string' ? document.getElementById(a) : null, key, any, k = e ? e.keyCode : 0;
    if (!(l && l.tagName == 'SELECT' && l.size > 1)) l = document.getElementById('lstMatch');
    if (!l) return;
    if (typeof b == 'string') { key = b; any = c === true; }
    else { key = gf_ItemKey(box, typeof a == 'string' ? a : ''); var m = document.getElementById('chkMatchByName'); any = c != 'false' && !!(m && m.checked); }
    if (k == 38 || k == 40) { if (l.options.length) l.selectedIndex = Math.min(Math.max(l.selectedIndex + (k == 40 ? 1 : -1), 0), l.options.length - 1); return; }
    if (k == 9 || k == 13 || k == 16) return;
    if (k == 27 || box.value == '') { l.gs_Box = box; gf_PickItem(l, null); return; }
    gf_ListItems(box, l, key, box.value, any);
}
function GetItemsClient(box, e) { return GetItems(box, e); }
function GetProjectItems(box, e) { return GetItems(box, e); }
// The list button beside a box (SetList(box, view, ...)): all entries of the box's list.
function SetList(boxId, view) {
    var b = document.getElementById(boxId), l = document.getElementById('lstMatch');
    if (b && l) gf_ListItems(b, l, gf_ItemKey(b, view), '', false);
}
function gf_ListItems(box, l, key, text, any) {
    l.gs_Box = box;
    if (!key) return;
    var x = new XMLHttpRequest();
    l.gs_Query = text;
    x.open('GET', gs_SiteRoot + 'AJAXEngine/GetItems.aspx?key=' + encodeURIComponent(key) + '&text=' + encodeURIComponent(text) + '&any=' + (any ? 1 : 0), true);
    x.onload = function () {
        if (l.gs_Query !== text || l.gs_Box !== box) return;
        var a = x.status == 200 && x.responseText ? x.responseText.split('\n') : [], r = box.getBoundingClientRect();
        l.options.length = 0;
        for (var i = 0; i < a.length; i++) l.options[i] = new Option(a[i].replace(/\s*(;\.|\|\|)\s*/g, ' - ').replace(/( - )+$/, ''), a[i]);
        if (!a.length) { l.style.display = 'none'; return; }
        l.style.position = 'absolute'; l.style.left = (r.left + window.pageXOffset) + 'px'; l.style.top = (r.bottom + window.pageYOffset) + 'px';
        l.style.display = ''; l.style.visibility = 'visible';
        l.onmousedown = function (ev) { if (ev.target.tagName == 'OPTION') l.gs_Down = ev.target; };
        l.onclick = function () { gf_PickItem(l, true); };
    };
    x.send();
}
// Puts the chosen entry's ID (the text before ";." or "|") into the box and hides the list.
function gf_PickItem(l, clicked) {
    var o = clicked === null ? null : l.gs_Down || l.options[l.selectedIndex], b = l.gs_Box;
    if (o && b) {
        var v = o.value.split(/;\.|\|/)[0].replace(/^\s+|\s+$/g, '');
        if (b.value != v) { b.value = v; if (clicked && b.onchange) b.onchange(); }
    }
    l.gs_Down = null; l.gs_Query = null; l.options.length = 0; l.style.display = 'none';
}
function hideListbox(listId) { var l = document.getElementById(listId); if (l && l.gs_Box) gf_PickItem(l, false); }
function gf_HideListBox(listId) { hideListbox(listId); }
