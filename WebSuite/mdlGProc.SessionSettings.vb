' Copies per-database settings into the ASP.NET session so later pages can read them without
' querying again: display captions from CustomLabel, default activity codes and decimal places
' from BQSTable, and a set of permission flags. Both lookup methods use the OleDb connection
' stored under session key "cnGlobal", so that key must hold an open connection before they are
' called. Each setting is first written with a built-in default and then replaced only if a query
' returns non-blank text, so the key is filled even when the query fails.
' gp_SetSecuritySessionVariables gets its security switch from gp_IsBQSecurityOn, which reads the
' first character of the supervisor settings string.
Partial Public Module mdlGProc

#Region "Function Library"
    ''' <summary>
    ''' Fills each caption session key by running one scalar query per entity caption on a single
    ''' reused command. Query failures are ignored.
    ''' </summary>
    Sub gp_GetCustomLabels()
        Dim cmdTemp As New OleDb.OleDbCommand
        Dim string_Renamed As String

        ' Late-bound cast from the session object. If the key is empty or the connection is
        ' closed, every ExecuteScalar below throws, is caught, and only the defaults remain.
        cmdTemp.Connection = System.Web.HttpContext.Current.Session("cnGlobal")

        ' Each block follows the same pattern: write the default, then overwrite it only when the
        ' lookup gives non-blank text.
        System.Web.HttpContext.Current.Session("CompanyCustomLabel") = "Company"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='CAPTION';"
            ' ExecuteScalar returns Nothing when no row matches, and concatenating with "" turns
            ' that into an empty string, so the Trim check below never sees Nothing.
            string_Renamed = cmdTemp.ExecuteScalar & ""

            ' The blank test uses the trimmed text, but the untrimmed result is stored. For
            ' example, "  " keeps the default "Company", while " Firm " is stored with its spaces.
            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("CompanyCustomLabel") = string_Renamed
            End If
        Catch

        End Try

        ' The tax captions are read as Company rows whose field name includes the abbreviation in
        ' parentheses, so the WHERE text must match the stored field name exactly.
        System.Web.HttpContext.Current.Session("CMainExpenseTax") = "Main Expense Tax"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='Main Expense Tax (MET)';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("CMainExpenseTax") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("CMainServiceTax") = "Main Service Tax"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='Main Service Tax (MST)';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("CMainServiceTax") = string_Renamed
            End If
        Catch

        End Try

        ' Time Entry has a caption for the screen and one for each of its three flag fields; each
        ' flag key defaults to "Flag N".
        System.Web.HttpContext.Current.Session("TECustomLabel") = "Time Entry"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='CAPTION';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("TECustomLabel") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("TECustomLabelFlag1") = "Flag 1"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag1';"
            string_Renamed = cmdTemp.ExecuteScalar() & ""

            If string_Renamed.Trim() <> "" Then
                System.Web.HttpContext.Current.Session("TECustomLabelFlag1") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("TECustomLabelFlag2") = "Flag 2"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag2';"
            string_Renamed = cmdTemp.ExecuteScalar() & ""

            If string_Renamed.Trim() <> "" Then
                System.Web.HttpContext.Current.Session("TECustomLabelFlag2") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("TECustomLabelFlag3") = "Flag 3"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Time Entry' AND cFieldName='Flag3';"
            string_Renamed = cmdTemp.ExecuteScalar() & ""

            If string_Renamed.Trim() <> "" Then
                System.Web.HttpContext.Current.Session("TECustomLabelFlag3") = string_Renamed
            End If
        Catch

        End Try

        ' The key is spelled "VNDRCustonLabel"; code that reads this caption must use the same
        ' spelling.
        System.Web.HttpContext.Current.Session("VNDRCustonLabel") = "Vendor"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Vendor' AND cFieldName='CAPTION';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("VNDRCustonLabel") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("ELCustomLabel") = "Expense Log"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Expense Log' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("ELCustomLabel") = string_Renamed
            End If
        Catch

        End Try

        ' The Project and Employee captions go into keys ending in "_0", unlike the other
        ' captions.
        System.Web.HttpContext.Current.Session("gs_Project_CusLabels_0") = "Project"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Project' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_Project_CusLabels_0") = string_Renamed
            End If
        Catch

        End Try


        System.Web.HttpContext.Current.Session("gs_Employee_CusLabels_0") = "Employee"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Employee' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_Employee_CusLabels_0") = string_Renamed
            End If
        Catch

        End Try

        ' The database table name is 'Expense Code', but the default caption is just "Expense".
        System.Web.HttpContext.Current.Session("EC_CustomLabel") = "Expense"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Expense Code' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("EC_CustomLabel") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("Client_CustomLabel") = "Client"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Client' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("Client_CustomLabel") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("ClientCon_CustomLabel") = "Client Contact"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Client Contact' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("ClientCon_CustomLabel") = string_Renamed
            End If
        Catch

        End Try

        ' The table name is 'Activity Code', while the default caption is "Activity".
        System.Web.HttpContext.Current.Session("Activity_CustomLabel") = "Activity"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Activity Code' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("Activity_CustomLabel") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("Budget_CustomLabel") = "Budget"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Budget' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("Budget_CustomLabel") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("Estimate_CustomLabel") = "Estimate"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Estimate' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("Estimate_CustomLabel") = string_Renamed
            End If
        Catch

        End Try

        ' Runs the Company caption lookup a second time, without the trailing semicolon.
        ' CompanyCustomLabel ends up holding whatever this final lookup leaves.
        System.Web.HttpContext.Current.Session("CompanyCustomLabel") = "Company"
        Try
            cmdTemp.CommandText = "SELECT cFieldCaption FROM CustomLabel WHERE cTableName = 'Company' AND cFieldName='CAPTION'"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("CompanyCustomLabel") = string_Renamed
            End If
        Catch

        End Try

        ' Only the command is disposed here. The shared connection in the session stays open for
        ' other callers.
        cmdTemp.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the default activity codes for compensation, holiday, sick and vacation time, plus the
    ''' number of decimal places, from name/value rows in BQSTable. It uses the same
    ''' default-then-override pattern as gp_GetCustomLabels.
    ''' </summary>
    Sub gp_GetCustomActivities()
        Dim cmdTemp As New OleDb.OleDbCommand
        Dim string_Renamed As String

        cmdTemp.Connection = System.Web.HttpContext.Current.Session("cnGlobal")

        ' The defaults use the "GEN:xxx" form; a non-blank ParamValue for the matching ACTIVITY_
        ' parameter replaces it as is.
        System.Web.HttpContext.Current.Session("gs_DefaultGENCOMP") = "GEN:COMP"
        Try
            cmdTemp.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName = 'ACTIVITY_COMP' ;"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENCOMP") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("gs_DefaultGENHOL") = "GEN:HOL"
        Try
            cmdTemp.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_HOL';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENHOL") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("gs_DefaultGENSICK") = "GEN:SICK"
        Try
            cmdTemp.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_SICK';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENSICK") = string_Renamed
            End If
        Catch

        End Try

        System.Web.HttpContext.Current.Session("gs_DefaultGENVAC") = "GEN:VAC"
        Try
            cmdTemp.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='ACTIVITY_VAC';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim() <> "" Then
                System.Web.HttpContext.Current.Session("gs_DefaultGENVAC") = string_Renamed
            End If
        Catch

        End Try

        ' Unlike the other settings, this one is stored as an Integer rather than a String, so
        ' readers get a number.
        System.Web.HttpContext.Current.Session("No_Decimals") = 2
        Try
            cmdTemp.CommandText = "SELECT ParamValue FROM BQSTable WHERE ParamName ='MISC_DECIMAL_PLACES';"
            string_Renamed = cmdTemp.ExecuteScalar & ""

            If string_Renamed.Trim <> "" Then
                ' CInt turns "3" into 3. A non-numeric value such as "abc" makes CInt throw, the
                ' Catch swallows it, and No_Decimals stays 2.
                System.Web.HttpContext.Current.Session("No_Decimals") = CInt(string_Renamed)
            End If
        Catch

        End Try

        ' The command is disposed, but the connection stored under "cnGlobal" is left open.
        cmdTemp.Dispose()

    End Sub

    ''' <summary>
    ''' Records whether security is on, then sets each listed menu, module, timer and report
    ''' permission key to True.
    ''' </summary>
    Sub gp_SetSecuritySessionVariables()
        ' Calls gp_IsBQSecurityOn, which needs "cnGlobal" in the session because it passes that
        ' connection to the settings lookup.
        System.Web.HttpContext.Current.Session("gb_SecurityOn") = gp_IsBQSecurityOn()

        ' None of the flags below depend on gb_SecurityOn. Each one is assigned the constant True.
        System.Web.HttpContext.Current.Session("MainSecurity_BR") = True
        System.Web.HttpContext.Current.Session("MainSecurity_IR") = True
        System.Web.HttpContext.Current.Session("MainSecurity_CLIENT") = True
        System.Web.HttpContext.Current.Session("MainSecurity_PROJECT") = True
        System.Web.HttpContext.Current.Session("MainSecurity_EMPLOYEE") = True
        System.Web.HttpContext.Current.Session("MainSecurity_TC") = True
        System.Web.HttpContext.Current.Session("MainSecurity_TIMER") = True
        System.Web.HttpContext.Current.Session("MainSecurity_EL") = True
        System.Web.HttpContext.Current.Session("MainSecurity_SEARCH") = True
        System.Web.HttpContext.Current.Session("MainSecurity_AC") = True
        System.Web.HttpContext.Current.Session("MainSecurity_EC") = True
        System.Web.HttpContext.Current.Session("MainSecurity_REPORTS") = True
        System.Web.HttpContext.Current.Session("MainSecurity_MOREREPORTS") = True
        System.Web.HttpContext.Current.Session("MainSecurity_SYS_SETTINGS") = True
        System.Web.HttpContext.Current.Session("MainSecurity_USER_SETTINGS") = True
        System.Web.HttpContext.Current.Session("MainSecurity_CL") = True
        System.Web.HttpContext.Current.Session("MainSecurity_BUDGET") = True
        System.Web.HttpContext.Current.Session("MainSecurity_ESTIMATE") = True
        System.Web.HttpContext.Current.Session("MainSecurity_PAYMENT") = True
        System.Web.HttpContext.Current.Session("MainSecurity_PROJECTCONTROL") = True
        System.Web.HttpContext.Current.Session("MainSecurity_SFS") = True
        System.Web.HttpContext.Current.Session("MainSecurity_EFS") = True

        ' Flags for the timer, time card, expense log and general read/update access.
        System.Web.HttpContext.Current.Session("giAllowMutipleTimer") = True

        System.Web.HttpContext.Current.Session("giTimerAllowRun") = True
        System.Web.HttpContext.Current.Session("SYS_AllowRead") = True
        System.Web.HttpContext.Current.Session("SYS_AllowUpdate") = True
        System.Web.HttpContext.Current.Session("giAllowToUseTC") = True
        System.Web.HttpContext.Current.Session("AllowRead_IR") = True
        System.Web.HttpContext.Current.Session("giAllowToUseEL") = True
        System.Web.HttpContext.Current.Session("giAllowRead") = True

        ' One flag for each report category.
        System.Web.HttpContext.Current.Session("giAgingReports") = True
        System.Web.HttpContext.Current.Session("giActivityReports") = True
        System.Web.HttpContext.Current.Session("giExpenseReports") = True
        System.Web.HttpContext.Current.Session("giBillingReports") = True
        System.Web.HttpContext.Current.Session("giClientReports") = True
        System.Web.HttpContext.Current.Session("giCompanyReports") = True
        System.Web.HttpContext.Current.Session("giEmployeeReports") = True
        System.Web.HttpContext.Current.Session("giProjectReports") = True
        System.Web.HttpContext.Current.Session("giPaymentReports") = True
        System.Web.HttpContext.Current.Session("giAnalysisReports") = True
        System.Web.HttpContext.Current.Session("giRecentReports") = True

        ' Additional main-menu permission keys, also set to True.
        System.Web.HttpContext.Current.Session("MainSecurity_PROJECTJOURNAL") = True

        System.Web.HttpContext.Current.Session("MainSecurity_CHARTOFACCOUNTS") = True

        System.Web.HttpContext.Current.Session("MainSecurity_SECURITY") = True
        System.Web.HttpContext.Current.Session("MainSecurity_COMPANY") = True
        System.Web.HttpContext.Current.Session("MainSecurity_LOGVIEWER") = True


    End Sub

    ''' <summary>
    ''' Returns True only when the supervisor settings string starts with the digit 1. An empty
    ''' string, a non-numeric first character, or any other digit gives False.
    ''' </summary>
    Function gp_IsBQSecurityOn() As Boolean
        ' check if security is on
        Dim lb_SecurityOn As Boolean
        Dim SecuSettings As String
        Dim l_SecurityOn As Short
        ' Passes level 0, the "SUPERVISOR" name, the session connection and True. Only the first
        ' character of the returned string is used below.
        SecuSettings = gf_GetSecuritySettings(0, "SUPERVISOR", System.Web.HttpContext.Current.Session("cnGlobal"), True)

        ' In VB a Nothing string compares equal to "", so a Nothing result also takes the Else
        ' branch.
        If SecuSettings <> "" Then
            Try
                ' Left(…, 1) takes the first character. For example, "1…" gives 1, "0…" gives 0,
                ' and "Y…" makes CShort throw, which the Catch turns into 0.
                l_SecurityOn = CShort(Microsoft.VisualBasic.Left(SecuSettings, 1))
            Catch
                l_SecurityOn = 0
            End Try

            ' Only the exact value 1 turns security on. For example, a leading "2" gives False.
            If l_SecurityOn = 1 Then
                lb_SecurityOn = True
            Else
                lb_SecurityOn = False
            End If
        Else
            lb_SecurityOn = False
        End If
        Return lb_SecurityOn
    End Function

#End Region

End Module
