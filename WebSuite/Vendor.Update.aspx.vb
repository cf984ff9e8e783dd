Imports System.Web
Imports System.Security
Imports System.SecurityException
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports Crystaldecisions.Crystalreports.Engine
Imports System.Web.UI.WebControls.DataGridItem
Imports System.Web.UI.WebControls.ListItemCollection
Imports System.Web.UI.WebControls.ListItem
Imports System.Drawing.Color

Partial Public Class Vendor_Vendor
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Saves the edited employee row, then syncs its WebUsers seat and its security settings in
    ''' that order, and logs the change. The employee ID comes from Session("txtEmpID"), so callers
    ''' must set it first, as lnkUpdate_Click does.
    ''' </summary>
    Private Sub fp_GeneralUpdate()
        Dim lobjCommand As OleDbCommand
        Dim lstr_empChkSql As String
        Dim lin_empChkValue As Short
        Dim lintEmpRoleIndex As Short
        Dim lintSubmitToIndex As Short

        lintEmpRoleIndex = ddEmpRole.SelectedIndex
        lintSubmitToIndex = ddSubmitTo.SelectedIndex

        ' If the Employee Status is inActive, then
        ' check whether it is associated with any Project.
        ' If it is associated with Project, then
        ' we should not allow to make the Employee Status to Inactive, 
        ' otherwise we will allow the user to change it.
        If ddEmpStatus.SelectedValue = "Inactive" Then
            ' Setting the status to Inactive stops here, before anything is written, when a
            ' Project row still lists the employee; the helper has already queued the alert.
            If ff_IsEmpAssociatedWithProj() = False Then
                Exit Sub
            End If
        End If


        ' Text fields go in as "?" markers, while role, submit-to, flags, rates, overhead and
        ' dates are written into the SQL as literals and take no parameter.
        Dim lstr_sql As String = String.Empty
        Try
            lstr_sql = "UPDATE Employee SET "
            lstr_sql = lstr_sql + "EmpSSN = ?, "
            lstr_sql = lstr_sql + "EmpSalt = ?, "
            lstr_sql = lstr_sql + "EmpFName = ?, "
            lstr_sql = lstr_sql + "EmpMI = ?, "
            lstr_sql = lstr_sql + "EmpLName = ?, "
            lstr_sql = lstr_sql + "EmpCompany = ?, "
            lstr_sql = lstr_sql + "EmpTitle = ?, "
            lstr_sql = lstr_sql + "EmpStreet = ?, "
            lstr_sql = lstr_sql + "EmpStreet2 = ?, "
            lstr_sql = lstr_sql + "EmpCity = ?, "
            lstr_sql = lstr_sql + "EmpState = ?, "
            lstr_sql = lstr_sql + "EmpZip = ?, "
            lstr_sql = lstr_sql + "EmpCountry = ?, "
            lstr_sql = lstr_sql + "EmpHPhone = ?, "
            lstr_sql = lstr_sql + "MobileNumber = ?, "
            lstr_sql = lstr_sql + "EmpExtension = ?, "
            lstr_sql = lstr_sql + "EmpHFax = ?, "
            lstr_sql = lstr_sql + "EmpEmail = ?, "
            lstr_sql = lstr_sql + "EmpOther1 = ?, "
            lstr_sql = lstr_sql + "EmpOther2 = ?, "
            lstr_sql = lstr_sql + "Status = ?, "

            'Update Name Security Modification
            lstr_sql = lstr_sql + "EmpNSS = ?, "
            ' gp_SaveEmployeeSecurity reads this session value at the end of the update, so it
            ' must be set before that call.
            Session("ddEmpSecurity") = ddEmpSecurity.SelectedValue

            ' Employee Role 
            lstr_sql = lstr_sql + "EmpRole =  " & ddEmpRole.SelectedIndex & ","
            lstr_sql = lstr_sql + "SubmitTo = " & ddSubmitTo.SelectedIndex & ", "
            lstr_sql = lstr_sql + "BQUser = " & CInt(chkEmpBQUser.Checked) & ", "
            ' A blank rate box uses Session("Decimal_Places") in its place; otherwise the text
            ' goes through CDbl, then Abs, then gf_ConvertNumToUSDecimal, so "-12.5" is written as
            ' 12.5. A non-numeric entry throws in CDbl and ends in the outer Catch.
            lstr_sql = lstr_sql + "EmpBillRate =   " & gf_ConvertNumToUSDecimal(Math.Abs(CDbl(IIf(txtEmpBR.Text.Trim.Equals(String.Empty), Session("Decimal_Places"), txtEmpBR.Text.Trim)))) & ", "
            lstr_sql = lstr_sql + "EmpOTBillRate = " & gf_ConvertNumToUSDecimal(Math.Abs(CDbl(IIf(txtEmpBROT.Text.Trim.Equals(String.Empty), Session("Decimal_Places"), txtEmpBROT.Text.Trim)))) & ", "
            lstr_sql = lstr_sql + "EmpCostRate =   " & gf_ConvertNumToUSDecimal(Math.Abs(CDbl(IIf(txtEmpCR.Text.Trim.Equals(String.Empty), Session("Decimal_Places"), txtEmpCR.Text.Trim)))) & ", "
            lstr_sql = lstr_sql + "EmpOTCostRate = " & gf_ConvertNumToUSDecimal(Math.Abs(CDbl(IIf(txtEmpCROT.Text.Trim.Equals(String.Empty), Session("Decimal_Places"), txtEmpCROT.Text.Trim)))) & ", "
            If Session("txtOverHeadMult") = "0" Then
                Session("txtOverHeadMult") = "1"
            End If
            ' Blank and zero both end up as 1, and the sign is dropped: "0" gives 1, "-2" gives 2,
            ' "1.5" stays 1.5.
            Dim ldbl_OverHeadMult As Double = Math.Abs(CDbl(IIf(txtOverHeadMult.Text.Trim.Equals(String.Empty), 0.0, txtOverHeadMult.Text.Trim)))
            If ldbl_OverHeadMult = 0 Then
                ldbl_OverHeadMult = 1
            End If
            lstr_sql = lstr_sql + "OverheadFactor = " & ldbl_OverHeadMult & ", "

            ' If any of the three hire-date lists still shows its placeholder, the hire date
            ' becomes today. This check reads SelectedValue, while the release and reminder checks
            ' below read SelectedItem.Text.
            If ddHireMonth.SelectedValue = "MM" Or ddHireDay.SelectedValue = "DD" Or ddHireYear.SelectedValue = "YYYY" Then
                ls_empHireDate = gf_ConvertDateToString(System.DateTime.Today.Day, System.DateTime.Today.Month, System.DateTime.Today.Year)
            Else
                ls_empHireDate = gf_ConvertDateToString(ddHireDay.SelectedItem.Text, ddHireMonth.SelectedItem.Text, ddHireYear.SelectedItem.Text)
            End If
            ' The date text is parsed by CDate and formatted by MakeUSDATE, then quoted as a
            ' literal rather than passed as a parameter.
            lstr_sql = lstr_sql + "EmpDateHired = '" + MakeUSDATE(CDate(ls_empHireDate), False) + "', "

            ' A partly chosen release date is written as NULL, and the parts that were chosen are
            ' dropped.
            If ddReleaseMonth.SelectedItem.Text = "MM" Or ddReleaseDay.SelectedItem.Text = "DD" Or ddReleaseYear.SelectedItem.Text = "YYYY" Then
                lstr_sql = lstr_sql + "EmpDateReleased = NULL, "
            Else
                ls_empReleaseDate = gf_ConvertDateToString(ddReleaseDay.SelectedItem.Text, ddReleaseMonth.SelectedItem.Text, ddReleaseYear.SelectedItem.Text)
                lstr_sql = lstr_sql + "EmpDateReleased = '" + MakeUSDATE(CDate(ls_empReleaseDate), False) + "', "
            End If
            lstr_sql = lstr_sql + "EmpContact = ?, "
            lstr_sql = lstr_sql + "EmpContactRelation = ?, "
            lstr_sql = lstr_sql + "EmpContactPhone = ?, "
            ' CInt(True) is -1 and CInt(False) is 0, the same encoding the BQUser flag uses above.
            lstr_sql = lstr_sql + "EmpReminderOnOff = " + CInt(chkEmpDate.Checked).ToString() + ", "
            If ddRemindMonth.SelectedItem.Text = "MM" Or ddRemindDay.SelectedItem.Text = "DD" Or ddRemindYear.SelectedItem.Text = "YYYY" Then
                lstr_sql = lstr_sql + "EmpReminderDate = NULL, "
            Else
                ls_empDate = gf_ConvertDateToString(ddRemindDay.SelectedItem.Text, ddRemindMonth.SelectedItem.Text, ddRemindYear.SelectedItem.Text)
                lstr_sql = lstr_sql + "EmpReminderDate = '" + MakeUSDATE(CDate(ls_empDate), False) + "', "
            End If
            If ddNxtRemindMonth.SelectedItem.Text = "MM" Or ddNxtRemindDay.SelectedItem.Text = "DD" Or ddNxtRemindYear.SelectedItem.Text = "YYYY" Then
                lstr_sql = lstr_sql + "EmpNextImpDate = NULL, "
            Else
                ls_empImpDate = gf_ConvertDateToString(ddNxtRemindDay.SelectedItem.Text, ddNxtRemindMonth.SelectedItem.Text, ddNxtRemindYear.SelectedItem.Text)
                lstr_sql = lstr_sql + "EmpNextImpDate = '" + MakeUSDATE(CDate(ls_empImpDate), False) + "', "
            End If
            lstr_sql = lstr_sql + "EmpLoadReminder = " + CInt(chkEmpRemind.Checked).ToString() + ", "
            lstr_sql = lstr_sql + "EmpReminderMessage = ?, "
            lstr_sql = lstr_sql + "EmpOther3 = ?, "
            lstr_sql = lstr_sql + "EmpOther4 = ?, "
            lstr_sql = lstr_sql + "EmpOther5 = ? "

            ' The ID marker is the last "?", so its parameter must be added last.
            lstr_sql = lstr_sql + " WHERE EmployeeID = ?;"
            ' OleDb binds "?" markers by position, so the parameters below must stay in the same
            ' order as the markers in the SQL text. A new marker needs its AddWithValue at the
            ' matching place, and the parameter names are ignored.
            Dim lcmd_ins As New OleDbCommand(lstr_sql, Session("cnGlobal"))
            lcmd_ins.Parameters.AddWithValue("@EmpSSN", txtEmpSS.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpSalt", ddEmpName.SelectedValue)
            lcmd_ins.Parameters.AddWithValue("@EmpFName", txtEmpFName.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpMI", txtEmpMI.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpLName", txtEmpLName.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpCompany", txtCompany.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpTitle", txtEmpTitle.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpStreet", txtEmpStreet.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpStreet2", txtEmpstreet2.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpCity", txtEmpCity.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpState", txtEmpState.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpZip", gf_CleanPhoneNumber(txtEmpZip.Text))
            lcmd_ins.Parameters.AddWithValue("@EmpCountry", txtEmpCountry.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpHPhone", gf_CleanPhoneNumber(txtEmpPhone.Text))
            lcmd_ins.Parameters.AddWithValue("@MobileNumber", gf_CleanPhoneNumber(txtMobNo.Text))
            lcmd_ins.Parameters.AddWithValue("@EmpExtension", txtEmpExt.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpHFax", gf_CleanPhoneNumber(txtEmpFax.Text))
            lcmd_ins.Parameters.AddWithValue("@EmpEmail", txtEmpEmail.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpOther1", txtEmpOther1.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpOther2", txtEmpOther2.Text)
            lcmd_ins.Parameters.AddWithValue("@Status", ddEmpStatus.SelectedValue)
            lcmd_ins.Parameters.AddWithValue("@EmpNSS", ddEmpSecurity.SelectedValue)
            lcmd_ins.Parameters.AddWithValue("@EmpContact", txtEmpDetFName.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpContactRelation", txtEmpRelation.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpContactPhone", gf_CleanPhoneNumber(txtEmpPh.Text))
            lcmd_ins.Parameters.AddWithValue("@EmpReminderMessage", txtEmpRemindMess.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpOther3", txtEmpOther3.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpOther4", txtEmpOther4.Text)
            lcmd_ins.Parameters.AddWithValue("@EmpOther5", txtEmpOther5.Text)
            lcmd_ins.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID"))
            ' This commits the employee row on its own. A later failure in the web-user or
            ' security steps does not undo it.
            lcmd_ins.ExecuteNonQuery()

            ' A web-user seat is claimed only when the employee holds none for this product code.
            ' Seats are counted across the WebUsers rows whose Misc1 equals Session("ProdCode").
            If chkWebUser.Checked = True Then
                lstr_empChkSql = "SELECT COUNT(*) FROM WebUsers WHERE  WebUsers.Misc1 = '" & Session("ProdCode") & "';"
                lobjCommand = New OleDbCommand(lstr_empChkSql, Session("cnGlobal"))
                ' The count query runs twice, once for the DBNull check and once for the value. If
                ' it returns DBNull, the count stays 0.
                If Not IsDBNull(lobjCommand.ExecuteScalar()) Then
                    lin_empChkValue = lobjCommand.ExecuteScalar()
                End If

                lstr_empChkSql = "SELECT EmployeeID FROM WebUsers WHERE  WebUsers.Misc1 = '" & Session("ProdCode") & "'" _
                                            & " AND EmployeeID=?;"
                lobjCommand = New OleDbCommand(lstr_empChkSql, Session("cnGlobal"))
                lobjCommand.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID"))

                ' No matching row means this employee has no seat yet. With a limit of 5, a count
                ' of 5 refuses the seat and a count of 4 inserts it.
                If lobjCommand.ExecuteScalar() = Nothing Then
                    If lin_empChkValue >= Session("gvi_NumOfPaidWebUsers") Then
                        Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Status: You Cannot Mark Employee as BillQuick Web User as You have already assigned All Paid Users.'); </script>")
                        ' On refusal the employee update is already saved; only the session flag
                        ' for the web-user box is cleared.
                        Session("chkEmpWebUser") = "0"
                    Else
                        ' The ID is stored upper-cased here, while the Employee row keeps the case
                        ' as typed.
                        lstr_empChkSql = "INSERT INTO WebUsers (EmployeeID,Misc1) VALUES (?,'" & Session("ProdCode") & "');"
                        lobjCommand = New OleDbCommand(lstr_empChkSql, Session("cnGlobal"))
                        lobjCommand.Parameters.AddWithValue("@EmployeeID", UCase(Session("txtEmpID")))
                        lobjCommand.ExecuteNonQuery()
                    End If
                End If
            Else
                ' When the box is unchecked, any existing seat row for the employee is deleted
                ' through gf_DeleteRecord.
                lstr_empChkSql = "SELECT EmployeeID FROM WebUsers WHERE  WebUsers.Misc1 = '" & Session("ProdCode") & "'" _
                                        & " AND EmployeeID=?;"
                lobjCommand = New OleDbCommand(lstr_empChkSql, Session("cnGlobal"))
                lobjCommand.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID"))
                If lobjCommand.ExecuteScalar() <> Nothing Then
                    gf_DeleteRecord(Session("txtEmpID"), "EmployeeID", "WebUsers", Session("gs_DataProvider"), Session("cnGlobal"))
                End If
            End If

            lobjCommand.Dispose()
            lobjCommand = Nothing
            Session("EmpMode") = "Edit"
            ' Reapplies the security chosen in ddEmpSecurity, using the session values set earlier
            ' in this method.
            gp_SaveEmployeeSecurity()
            Try
                ' A failure to write the event log is ignored and does not reach the outer Catch.
                WriteToEventLogFile(Session("gs_UserID").ToString, "Vendor", "Modify", txtEmpID.Text.Trim + " ")
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any exception in the statements above lands here, and the steps that already ran
            ' stay in the database because no transaction wraps them.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while saving data.' ); </script>")
        End Try

    End Sub

    ''' <summary>
    ''' Only the ID is trimmed before the blank check; the first and last names are compared as
    ''' typed. On failure it registers the alert and returns False.
    ''' </summary>
    Private Function ff_GeneralRequiredFieldsExists() As Boolean
        'Validates If the following fields are not empty
        If Trim(txtEmpID.Text) = "" Or txtEmpFName.Text = "" Or txtEmpLName.Text = "" Then
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Employee ID ,Last Name, First Name are required field and cannot be left blank.'); </script>")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The result is True when no Project row references the employee, which lets fp_GeneralUpdate
    ''' continue. It is False, with an alert, when one or more rows do.
    ''' </summary>
    Private Function ff_IsEmpAssociatedWithProj() As Boolean
        ' If the Employee Status is inActive, then
        ' check whether it is associated with any Project.
        Dim lstr_EmpChkSql As String = String.Empty
        lstr_EmpChkSql = "SELECT EmployeeID FROM Project WHERE  EmployeeID = ?;"
        Dim lobjCommand As New OleDbCommand(lstr_EmpChkSql, Session("cnGlobal"))
        lobjCommand.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID"))
        ' ExecuteScalar returns Nothing when the query finds no row, and that is the only case
        ' that allows the status change.
        If lobjCommand.ExecuteScalar() = Nothing Then
            ff_IsEmpAssociatedWithProj = True
        Else
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Employee ID Associated with Project. Cant be set to Inactive.'); </script>")
            ff_IsEmpAssociatedWithProj = False
        End If
    End Function
    ''' <summary>
    ''' Copies the ID from the textbox into the session before updating, because fp_GeneralUpdate
    ''' and its helpers read only the session copy. It then reloads the grid on its current page.
    ''' </summary>
    Protected Sub lnkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpdate.Click

        ' After getting all the information ready... Call the update 
        ' information to do the update
        Session("txtEmpID") = txtEmpID.Text
        fp_GeneralUpdate()
        fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)
    End Sub


    Private Sub fp_FillList()
        Dim lstr_sql As String
        Dim ldt_List As DataTable
        Dim ldr_List As DataRow

        ' SQL Server joins with "+", where one null part would null the whole string, so each part
        ' is wrapped in coalesce. The other branch uses the "&" operator, which treats a null part
        ' as empty.
        If UCase(Session("gs_DataProvider")) = "SQL" Then
            lstr_sql = "SELECT EmployeeID, EmployeeID + ' || ' + coalesce(EmpLName,'') + ' || '  + coalesce(EmpFName,'') + ' || ' + coalesce(EmpMI,'') + ' || ' +  coalesce(EmpTitle,'') as ID"
        Else
            lstr_sql = "SELECT EmployeeID, EmployeeID & "" || "" & EmpLName & "" || ""  & EmpFName & "" || "" & EmpMI & "" || "" &  EmpTitle as ID"
        End If

        ' Only employees with a null or Active status are listed.
        lstr_sql = lstr_sql & " FROM Employee WHERE (Status IS NULL OR Status='Active') "

        'Adding the user's employee filters
        Dim lstr_Filter As String
        ' The per-user EMP_FILTERS setting is placed inside IN(...) exactly as stored, so it must
        ' already be a ready SQL value list. An empty setting adds no filter.
        lstr_Filter = gf_GetSettings(Session("cnGlobal"), "EMP_FILTERS", "", True, UCase(Session("gs_UserID")))
        If lstr_Filter <> "" Then
            lstr_sql = lstr_sql & "AND EmployeeID IN(" & lstr_Filter & ") "
        End If

        lstr_sql = lstr_sql & "ORDER BY EmployeeID;"

        ldt_List = gf_GetDataTable(Session("CnGlobal"), lstr_sql, 1, 10, Session("MaximumRecords"), True)

        ' A blank first row is inserted at index 0 so that a list bound to this table starts with
        ' an empty choice.
        ldr_List = ldt_List.NewRow
        ldr_List(0) = ""
        ldt_List.Rows.InsertAt(ldr_List, 0)
        ' The table is kept in the session under EmpManagerData so that other parts of the page
        ' can bind it.
        Session("EmpManagerData") = ldt_List

        ' Clear variables
        ldt_List.Dispose()
        ldt_List = Nothing
        ldr_List = Nothing

    End Sub

    Protected Sub lnkSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Session("txtEmpID") = txtEmpID.Text

        fp_SaveRecord()
    End Sub

    ''' <summary>
    ''' Turns a vendor into an employee by clearing IsSub, which fp_SaveRecord sets to -1 for
    ''' vendors. It then rebuilds the employee's group rows.
    ''' </summary>
    Protected Sub lnkCovertToEmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCovertToEmp.Click

        Try
            Dim lstrSql As String = String.Empty

            ' Only the textbox is checked for a selection; the queries below use
            ' Session("txtEmpID"), which the last save or update click set.
            If txtEmpID.Text = "" Then
                Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('" & "Please select a record before converting it to Employee." & "'); </script>")
                Exit Sub
            End If

            lstrSql = "Update Employee set IsSub = 0"
            lstrSql = lstrSql + " WHERE EmployeeID = ?;"
            Dim lcmd_update As New OleDbCommand(lstrSql, Session("cnGlobal"))
            lcmd_update.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID"))
            lcmd_update.ExecuteNonQuery()
            lstrSql = String.Empty
            ' The old group rows, including the "ALL V" row added when the vendor was saved, are
            ' removed before gp_UpdateGroupTables assigns the "Employee" groups.
            lstrSql = "DELETE FROM EmployeeGroupDetail WHERE EmployeeID = ?;"
            Dim lcmd_Delete As New OleDbCommand(lstrSql, Session("cnGlobal"))
            lcmd_Delete.Parameters.AddWithValue("@EmployeeID", Session("txtEmpID"))

            lcmd_Delete.ExecuteNonQuery()
            gp_UpdateGroupTables(Session("cnGlobal"), Session("txtEmpID").ToString, "Employee", Session("gs_DataProvider"), "")

            'Populating Grid when Vendor is marked as an Employee
            fp_PopulateEmpGrid(gridEmp.CurrentPageIndex)

        Catch lexpt_ErrorHandler As Exception
            ' If a step fails, the steps before it stay written, so IsSub can already be 0 while
            ' the group rows are unchanged.
            Page.ClientScript.RegisterClientScriptBlock(GetType(Vendor_Vendor), "Alert Message", "<script language=Javascript> alert('Error! Ocurred while converting to Employee.' ); </script>")
        End Try



    End Sub

    ''' <summary>
    ''' This is the handler bound to lnkSave.Click. It saves the record, then locks the ID box
    ''' whenever it holds text, whatever fp_SaveRecord returned.
    ''' </summary>
    Protected Sub lnkSave_Click1(sender As Object, e As EventArgs) Handles lnkSave.Click
        Session("txtEmpID") = txtEmpID.Text

        fp_SaveRecord()

        If txtEmpID.Text <> "" Then
            txtEmpID.Enabled = False
        End If
        ' The New button and link are set again from the add-new right, the same rule
        ' fp_ImplementVendorSecurity applies.
        cmdNew.Enabled = Session("AllowAddNew_Vendor")
        lnkNew.Enabled = Session("AllowAddNew_Vendor")
    End Sub



End Class
