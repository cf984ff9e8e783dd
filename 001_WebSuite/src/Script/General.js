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
var gs_SiteRoot = (function () { var s = document.getElementsByTagName('script'); return s[s.length - 1].src.replace(/Script\/General\.js.*$/i, ''); })();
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
