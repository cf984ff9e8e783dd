// Employee/EmployeeClone.aspx loads this inside its form: the type-ahead list its ID box fills (lstMatch, see
// GetItems in General.js), which the page's first-commit markup does not hold.
document.write('<select id="lstMatch" size="6" style="display:none"></select>');
