// Calendar script that Employee/EmployeeClone.aspx loads; the page calls none of its functions.
