' Sets up the Time & Expense navigator page the first time it is requested. It labels the tab
' links from per-session custom labels and wires each link to the client-side
' showListExplorerPages function, which is given the link id and the page to show. It also wires
' hover handlers that swap each tab panel's background image. When a "tabname" request value
' arrives, callJS registers a startup script so the browser opens that tab as soon as the page
' loads.
Public Partial Class TimeExpense_TimeExpense
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first request; later postbacks rely on view state to keep the texts and
        ' attributes set here.
        If IsPostBack = False Then
            lblVersion.Text = Session("ls_Version")

            lnkProject.Text = Session("gs_Project_CusLabels_0").ToString()
            lnkClient.Text = Session("Client_CustomLabel").ToString()
            LnkBtnCliContact.Text = Session("ClientCon_CustomLabel").ToString()
            lnkEmployee.Text = Session("gs_Employee_CusLabels_0").ToString()
            lnkVendor.Text = Session("VNDRCustonLabel").ToString()
            lnkActivity.Text = Session("Activity_CustomLabel").ToString()
            lnkExpense.Text = Session("EC_CustomLabel").ToString()

            ' The handler returns the script's result, so showListExplorerPages can cancel the
            ' link's own navigation or postback by returning false.
            lnkEmployee.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkEmployee','Employee/Employee.aspx')")
            lnkVendor.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkVendor','Vendor/Vendor.aspx')")
            lnkActivity.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkActivity','Activity/ActivityCodes.aspx')")
            lnkExpense.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkExpense','ExpenseCode.aspx')")
            lnkProject.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkProject','Project/Project.aspx')")
            lnkClient.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkClient','Client/Client.aspx')")
            LnkBtnCliContact.Attributes.Add("onclick", "javascript:return showListExplorerPages('LnkBtnCliContact','Client/ClientContact.aspx')")
            lnkChartofAccounts.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkChartofAccounts','ChartofAccounts/ChartofAccounts.aspx')")
            lnkReports.Attributes.Add("onclick", "javascript:return showListExplorerPages('lnkReports','ReportsNavigator.aspx')")
            ' Unlike the tab links, the result of Logout is not returned, so it cannot cancel the
            ' link's own action by returning false.
            lnkLogout.Attributes.Add("onclick", "javascript:Logout()")

            ' Each tab gets a matching pair: mouseover shows the highlighted slice, mouseout
            ' restores Tab2.jpg. The panel id passed (pnlTabX) must match the panel that wraps
            ' that link.
            lnkEmployee.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabEmployee','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkEmployee.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabEmployee','images_Navigator/images2007/Tab2.jpg')")

            lnkVendor.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabVendor','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkVendor.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabVendor','images_Navigator/images2007/Tab2.jpg')")

            lnkActivity.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabActivity','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkActivity.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabActivity','images_Navigator/images2007/Tab2.jpg')")

            lnkExpense.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabExpense','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkExpense.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabExpense','images_Navigator/images2007/Tab2.jpg')")

            lnkProject.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabProject','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkProject.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabProject','images_Navigator/images2007/Tab2.jpg')")

            lnkClient.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabClient','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkClient.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabClient','images_Navigator/images2007/Tab2.jpg')")

            LnkBtnCliContact.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabClientContact','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            LnkBtnCliContact.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabClientContact','images_Navigator/images2007/Tab2.jpg')")

            lnkReports.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabReports','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkReports.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabReports','images_Navigator/images2007/Tab2.jpg')")

            lnkChartofAccounts.Attributes.Add("onmouseover", "javascript:setBackgroungImage('pnlTabChartofAccounts','images_Navigator/images2007/slices-for-tabs_01.jpg')")
            lnkChartofAccounts.Attributes.Add("onmouseout", "javascript:setBackgroungImage('pnlTabChartofAccounts','images_Navigator/images2007/Tab2.jpg')")
            lblCompany.Text = Session("gs_CoNameLoginInfo")
            '**************Select the tab to open launch from employee screen button**************start
            If Not Request("tabname") = "" Then
                Select Case Request("tabname")
                    Case "pnlTabActivity"
                        callJS("lnkActivity", "Activity/ActivityCodes.aspx")
                    Case "pnlTabExpense"
                        callJS("lnkExpense", "ExpenseCode.aspx")
                    Case "pnlTabClient"
                        callJS("lnkClient", "Client/Client.aspx")
                    Case "pnlTabClientContact"
                        callJS("LnkBtnCliContact", "Client/ClientContact.aspx")
                    Case "pnlTabProject"
                        callJS("lnkProject", "Project/Project.aspx")
                    Case "pnlTabReports"
                        callJS("lnkReports", "ReportsNavigator.aspx")
                    Case "pnlTabChartofAccounts"
                        callJS("lnkChartofAccounts", "ChartofAccounts/ChartofAccounts.aspx")
                    Case "pnlTabVendor"
                        callJS("lnkVendor", "Vendor/Vendor.aspx")
                    ' Any value not listed, including a misspelt name, opens the Employee tab. For
                    ' example, tabname=pnlTabVendor runs callJS("lnkVendor",
                    ' "Vendor/Vendor.aspx"), but tabname=pnlTabEmp falls through to here.
                    Case Else
                        callJS("lnkEmployee", "Employee/Employee.aspx")
                End Select
            End If
            '**************Select the tab to open launch from employee screen button**************end
        End If
    End Sub
    ''' <summary>
    ''' Builds a complete script block, tags included, because the three-argument
    ''' RegisterStartupScript adds none. Startup scripts are emitted near the end of the form, so
    ''' the link elements already exist when the call runs.
    ''' </summary>
    Private Sub callJS(ByVal objID As String, ByVal url As String)
        Dim strJS As String = "<script language='javascript'>showListExplorerPages('" + objID + "','" + url + "');</script>"
        ' The type and key are fixed, so a second registration on the same request would be
        ' ignored; Page_Load calls this at most once per request.
        Page.ClientScript.RegisterStartupScript(GetType(Object), "SelectTabScript", strJS)
    End Sub
End Class
