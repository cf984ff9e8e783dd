// Calendar pop-up of Employee/EmployeeClone.aspx: the page writes the calendar's styles into itself; the
// style sheets stay missing, so there are none to write.
function getCalendarStyles() { return ''; }
