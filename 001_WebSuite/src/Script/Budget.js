// Budget, estimate and fee schedule pages: the new-budget/new-estimate/new-schedule popups call this on their
// opener after saving, so the opener posts back and picks up the new ID.
function RefreshOpener() { __doPostBack("", ""); }
