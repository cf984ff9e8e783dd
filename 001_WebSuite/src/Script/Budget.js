// Budget and estimate pages: the new-budget/new-estimate popups call this on their opener after saving,
// so the opener posts back and picks up the new ID.
function RefreshOpener() { __doPostBack("", ""); }
