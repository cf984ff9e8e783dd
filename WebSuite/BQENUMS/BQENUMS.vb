' Declares enumerations in the BQENUMS namespace, each member with an explicit integer value; most
' sets start at 0, but the control-type, pay-method and view-by sets start at 1.
Imports Microsoft.VisualBasic

Namespace BQENUMS
Public Enum DORVEDOR_CallingPage
    TimeCardPage = 0
    ExpenseLogPage = 1
    SimpleTimeCardPage = 2
End Enum
Public Enum DORVEDOR_TableName
    Employees = 0
    Projects = 1
    Activities = 2
    Expenses = 3
    Vendors = 4
    EmpVen = 5
    Items = 6
End Enum
Public Enum DORVEDOR_DataBaseType
    MSAccess = 0
    SQL = 1
    MSDE = 2
End Enum
Public Enum DORVEDOR_Status
    Active = 0
    InActive = 1
    All = 2
End Enum
Public Enum DORVEDOR_FillGridAS
    Employee = 0
    Activity = 1
    Expense = 2
    Project = 3

End Enum
''' <summary>
''' No member has value 0, so an unassigned variable of this type holds 0, which matches no named
''' member.
''' </summary>
Public Enum DORVEDOR_EmployeeControlType
    Project = 1
    Activity = 2
    Expense = 3
End Enum
''' <summary>
''' Project is 4 here but 1 in the employee control type, so their numbers can't be swapped.
''' </summary>
Public Enum DORVEDOR_ProjectControlType
    Employee = 1
    Activity = 2
    Expense = 3
    Project = 4
End Enum
Public Enum DORVEDOR_PayMethod
    Check = 1
    Cash = 2
    Credit = 3
    Writeoff = 4
    Other = 5
    Debit = 6
    Credit_Card = 7
    EFT = 8
    Money_Order = 9
    UseRetainer = 10

End Enum
Public Enum DORVEDOR_ViewBY
    Project = 1
    Client = 2
    Invoice = 3
End Enum
Public Enum DORVEDOR_CompTimeFrequency
    Daily = 0
    Weekly = 1
    BiWeekly = 2
    SemiMonthly = 3
    Monthly = 4
    Yearly = 5
End Enum
End Namespace
