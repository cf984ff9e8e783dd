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
