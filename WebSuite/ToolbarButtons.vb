''' <summary>
''' Main toolbar buttons. Each value is the security module ID of that part (as the pages pass it to
''' gf_GetSecuritySettings) and the index of its access flag in the general settings (module 0).
''' SEARCH, PROJECTCONTROL, SECURITY and LOGVIEWER have no module ID in the code; they take free numbers.
''' </summary>
Public Enum ToolbarButtons
    GEN = 0
    AC = 1
    PROJECTCONTROL = 2
    SECURITY = 3
    BR = 4
    BUDGET = 5
    CLIENT = 6
    COMPANY = 7
    TC = 8
    EMPLOYEE = 9
    EL = 10
    SFS = 11
    EFS = 12
    IR = 13
    PAYMENT = 14
    USER_SETTINGS = 15
    PROJECT = 16
    REPORTSVIEWER = 17
    SEARCH = 18
    MOREREPORTS = 19
    SYS_SETTINGS = 20
    EC = 21
    LOGVIEWER = 22
    TIMER = 23
    VENDOR = 29
    CL = 30
    ESTIMATE = 33
    PROJECTJOURNAL = 42
    CHARTOFACCOUNTS = 45
End Enum
