' Applies per-user permissions to the global settings page and wires up its client-side behavior.
' fp_GetSettingSecurity turns a pipe-delimited permission string into view, update and delete
' flags in session state, and it ends the response outright when viewing is denied.
' fp_ImplementSettingSecurity reads the update flag back from session to enable or disable both
' save controls, so it relies on those session values already being set; an unset value converts
' to False and disables saving. fp_ControlAttributes attaches JavaScript for file-browse popups,
' tab switching, field validation and button hover images. The save handler calls fp_SaveSettings
' and then emits a script that closes the browser window.
Imports WebSuite
Imports System.Data.OleDb
Imports WebSuite.mdlGProc
Imports WebSuite.GLOBALSMTP
Partial Public Class GlobalSettings
    Inherits System.Web.UI.Page


    Public Sub fp_ImplementSettingSecurity()
        ' The session value is an Object converted late-bound to Boolean, so a missing entry
        ' (Nothing) becomes False and the save controls are disabled.
        cmdSave.Enabled = Session("AllowUpdate_Setting")
        lnkSave.Enabled = Session("AllowUpdate_Setting")

    End Sub
    ''' <summary>
    ''' Grants every right first and only withdraws rights when the security switch in session is
    ''' on, so with security off the user gets full access.
    ''' </summary>
    Private Sub fp_GetSettingSecurity(ByVal UID As String)
        'outputs to global vars:
        ' Session("AllowRead_Setting") - user can view data
        ' Session("AllowUpdate_Setting") - user can make changes to data
        ' Session("AllowDelete_Setting") - user can delete data 
        Dim sSecurity As String
        ' Five slots, indexes 0 to 4. Only slots 0, 1 and 2 are consulted below (view, update,
        ' delete).
        Dim ai_Security(4) As Byte
        Dim ii As Short
        Dim iJJ As Short

        'security for the page overrides security for data
        Session("AllowRead_Setting") = True
        Session("AllowUpdate_Setting") = True
        Session("AllowDelete_Setting") = True

        ' Every slot defaults to 1 (allowed), so a permission string shorter than the slots read
        ' still grants the missing rights.
        For ii = 0 To 4
            ai_Security(ii) = CByte("1")
        Next ii

        ' A missing gb_SecurityOn entry compares as False here, so the permission lookup is
        ' skipped.
        If Session("gb_SecurityOn") = True Then
            ' The returned string is read as pipe-separated fields, one character each.
            sSecurity = gf_GetSecuritySettings(20, UID, Session("cnGlobal"), True)
            ' One Replace pass leaves a gap where empty fields sit next to each other: "|||0|"
            ' becomes "|1||0|" and then "|1|1|0|" on the second pass. Three passes fill runs of
            ' several adjacent empty fields with 1.
            sSecurity = sSecurity.Replace("||", "|1|").Replace("||", "|1|").Replace("||", "|1|")

            ' Strips the first and last character only when the string starts with a pipe, which
            ' assumes it also ends with one.
            If Left(sSecurity, 1) = "|" Then
                ' Example: "|1|0|1|" has length 7, so Mid from position 2 for 5 characters yields
                ' "1|0|1".
                sSecurity = Mid(sSecurity, 2, sSecurity.Length - 2)
            End If

            ' Stepping by 2 reads the characters at offsets 0, 2 and 4 of "1|0|1", giving '1', '0'
            ' and '1' for slots 0, 1 and 2. iJJ advances once per field.
            For ii = 0 To Len(Trim(sSecurity)) - 1 Step 2
                Try
                    ' Resets the slot to allowed before parsing. The Try swallows the out-of-range
                    ' error once iJJ passes 4, so extra fields are ignored.
                    ai_Security(iJJ) = CByte("1")
                Catch
                End Try
                Try
                    ' A character that is not a digit makes CByte throw, and the slot keeps the 1
                    ' set just above.
                    ai_Security(iJJ) = CByte(sSecurity.Substring(ii, 1))
                Catch
                End Try
                iJJ = iJJ + 1
            Next ii

            'View
            If ai_Security(0) = False Then
                ' A Byte compared with False compares against 0, so only a '0' flag withdraws a
                ' right and any other digit leaves it granted.
                Session("AllowRead_Setting") = False
            End If

            'Update
            If Session("AllowRead_Setting") = False Then
                ' Scroll-position scripting is turned off because the page is replaced by the
                ' plain message below.
                Me.MaintainScrollPositionOnPostBack = False
                Response.Write("<center><font face=Arial><b>You don't have BillQuick permissions to access this page<br>Please contact your System Administrator.<br>Thank You!")
                ' Response.End stops page processing here, so the update and delete checks below
                ' run only for users who may view.
                Response.End()
            End If
            ' Slot 1 drives AllowUpdate_Setting, which fp_ImplementSettingSecurity uses to enable
            ' the save controls.
            If ai_Security(1) = False Then
                Session("AllowUpdate_Setting") = False
            End If

            ' Slot 2 sets AllowDelete_Setting. Nothing in this file reads it.
            If ai_Security(2) = False Then
                Session("AllowDelete_Setting") = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' Adds only client-side attributes. No server state changes, so it can run on every request
    ''' without side effects.
    ''' </summary>
    Private Sub fp_ControlAttributes()

        ' Each browse button opens folderlist.aspx and passes the calling form, the textbox to
        ' fill, the root folder, the file extension and file-only selection. All popups share the
        ' window name List_Form, so a second click reuses the same window, and focus() brings it
        ' to the front.
        cmdBrowseFixed.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIFixed&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseHourly.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIHourly&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseHnte.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIHnte&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseMarketing.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIMarketing&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseOverhead.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIOverhead&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowsePercent.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIPercent&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseRecurring.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtRecurring&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseTnte.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDITnte&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseManual.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIManual&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseJoint.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDIJoin&RootFolder=Invoices&FileType=rpc&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")

        ' This group browses the Reports folder for rpt files instead of Invoices for rpc files.
        ' Each button targets its own txtDS textbox.
        cmdBrowseSFixed.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSFixed&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSHourly.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSHourly&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSHnte.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSHnte&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSMarketing.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSMarketing&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSOverhead.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSOverhead&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSPercent.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSPercent&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSRecurring.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSRecurring&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSRnte.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSRnte&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseSManual.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSManual&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")
        cmdBrowseRetainer.Attributes.Add("onClick", "javascript:var Nwnd= window.open('folderlist.aspx?frm=GlobalSettings&txtBox=txtDSRetainer&RootFolder=Reports&FileType=rpt&SelMode=File&IsAbsolutePath=False','List_Form','status=0,top=20,left=70,toolbar=0,width=580,height=600,scrollbars=1,resizable=1');Nwnd.focus();")

        ' Returning false cancels the default click action, so switching tabs stays in the
        ' browser. Each tab panel and its matching link call the same show function.
        pnlTimeExp.Attributes.Add("onclick", "javascript: showTEPanel();return false;")
        pnlTabActivity.Attributes.Add("onclick", "javascript: showActivityPanel();return false;")
        pnlTabTemplate.Attributes.Add("onclick", "javascript: showTemplatePanel();return false;")
        pnlTabOptions.Attributes.Add("onclick", "javascript: showOptionsPanel();return false;")
        pnlTabMisc.Attributes.Add("onclick", "javascript: showMisc();return false;")
        pnlTabMore.Attributes.Add("onclick", "javascript: showMorePanel();return false;")
        pnlMailSettings.Attributes.Add("onclick", "javascript: showMailPanel();return false;")
        lnkTimeExp.Attributes.Add("onclick", "javascript: showTEPanel();return false;")
        lnkActivity.Attributes.Add("onclick", "javascript: showActivityPanel();return false;")
        lnkTemplates.Attributes.Add("onclick", "javascript: showTemplatePanel();return false;")
        lnkOptions.Attributes.Add("onclick", "javascript: showOptionsPanel();return false;")
        lnkMisc.Attributes.Add("onclick", "javascript: showMisc();return false;")
        lnkMore.Attributes.Add("onclick", "javascript: showMorePanel();return false;")
        LinkMailSettings.Attributes.Add("onclick", "javascript: showMailPanel();return false;")

        ' The onblur checks run in the browser on leaving the field. They call script functions
        ' defined outside this code-behind.
        itxtMaxRecords.Attributes.Add("onblur", "javascript:IsValidNo(this)")
        itxtDateEntOlder.Attributes.Add("onblur", "javascript:IsNumeric2(this)")
        itxtDateEntGreater.Attributes.Add("onblur", "javascript:IsNumeric2(this)")

        ' Replacing href makes the help link open the help topic through DisplayHelp instead of
        ' navigating.
        lnkHelp.Attributes.Add("href", "javascript:DisplayHelp('/settings/system_settings.htm',true)")
        ' The hover pair swaps the save button image between its glow and normal versions.
        cmdSave.Attributes.Add("onmouseover", "javascript:btn_onmouseover(this,'imagesButton2007/saveglow.gif')")
        cmdSave.Attributes.Add("onmouseout", "javascript:btn_onmouseout(this,'imagesButton2007/save.gif')")
        ' Both hour checkboxes share chkHrs. Its return value can cancel the click.
        ichkShowAHrs.Attributes.Add("onclick", "javascript:return chkHrs()")
        ichkShowBHrs.Attributes.Add("onclick", "javascript:return chkHrs()")
        ' Each time-type dropdown gets one handler on click and a different one on change. Both
        ' return values can cancel the event.
        ddVacationTime.Attributes.Add("onclick", "javascript:return VacVal()")
        ddSickTime.Attributes.Add("onclick", "javascript:return SickVal()")
        ddHolidayTime.Attributes.Add("onclick", "javascript:return HoliVal()")
        ddCompTime.Attributes.Add("onclick", "javascript:return CompVal()")
        ddVacationTime.Attributes.Add("onchange", "javascript:return Vaclst()")
        ddSickTime.Attributes.Add("onchange", "javascript:return Sicklst()")
        ddHolidayTime.Attributes.Add("onchange", "javascript:return Holilst()")
        ddCompTime.Attributes.Add("onchange", "javascript:return Complst()")

    End Sub
    ''' <summary>
    ''' Saves first and then closes the window. The close script is registered only after
    ''' fp_SaveSettings returns without throwing.
    ''' </summary>
    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles cmdSave.Click
        fp_SaveSettings()
        ' The type plus the key "Alert Message" identify the script block, so registering it twice
        ' in one request emits it only once.
        Me.Page.ClientScript.RegisterClientScriptBlock(GetType(GlobalSettings), "Alert Message", _
        "<script language=Javascript> window.close(); </script>")
    End Sub

End Class
