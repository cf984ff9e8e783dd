' Picks the Crystal Reports file a page should open and points the report's database connections
' at the session's SQL Server. ff_SetReportFile reads session values set elsewhere (calling page,
' contract type, data provider, invoice settings) and stores the chosen path in
' Session("Report_Name"). CheckFileExists, AppendSQLToFile and GetCorrectPath adjust a file name
' for the SQL provider and look for it in report subfolders. Use_in_proc_RAS rewrites each
' connection's logon settings from session values and swaps them in through the report client
' document. ChkFieldinReport tests whether the loaded report document defines a named formula
' field.
Imports Microsoft.VisualBasic
Imports System.io
Imports DRARARA
Imports System.Data.SqlClient
Imports Jayrock.Json.Conversion

Partial Public Class Report_View
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Points every connection of the report at the server in Session("gs_ServerName").
    ''' fs_ArchiveConnectString is only tested for being empty. When it is not empty, the catalog
    ''' gets an "ARK" suffix, so a session catalog of "Sales" becomes "SalesARK". A report with no
    ''' connections leaves the loop body unrun.
    ''' </summary>
    Public Sub Use_in_proc_RAS(ByRef m_crNetDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByRef fs_ArchiveConnectString As String)
        Dim crDBFields As CrystalDecisions.ReportAppServer.DataDefModel.Fields = New CrystalDecisions.ReportAppServer.DataDefModel.Fields
        Dim crConnectionInfos As CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfos = New CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfos
        Dim crConnectionInfo As CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo = New CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo
        Dim crNewConnectionInfo As CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo = New CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo
        Dim crPropertyBag As CrystalDecisions.ReportAppServer.DataDefModel.PropertyBag = New CrystalDecisions.ReportAppServer.DataDefModel.PropertyBag
        Dim crReportClientDoc As CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument = m_crNetDoc.ReportClientDocument
        Dim crReportConnectionInfos As CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfos
        Dim lInd As Short

        'The first step is to get the connection information collection that we 
        'are going to modify so we can create our new TableLogOnInfo object
        crReportConnectionInfos = crReportClientDoc.DatabaseController.GetConnectionInfos(Nothing)

        'With most reports, there will only be one connection in the collection, 
        'for those reports that have more than one connection, we have to add some
        'logic in here to determine which one to modify
        For lInd = 0 To crReportConnectionInfos.Count - 1
            ' crConnectionInfo is the entry that gets edited. On the next line,
            ' crNewConnectionInfo receives this entry's settings before its property bag is
            ' changed, and ReplaceConnection later passes it as the connection being replaced.
            crConnectionInfo = crReportConnectionInfos.Item(lInd)
            crReportConnectionInfos.Item(lInd).CopyTo(crNewConnectionInfo, True)

            ' QE_LogonProperties holds the provider-level logon settings. The changes below are
            ' made on this bag and written back to the entry after the With blocks.
            crPropertyBag = crConnectionInfo.Attributes.ObjectValue("QE_LogonProperties")
            '  -NOTE: THIS PROPERTY BAG WORKS FOR CONNECTING TO SQL SERVER. IF YOU
            '   ARE CONNECTING TO A DIFFRENT DATA SOURCE THE PROPERTY BAG WILL
            '   RETURN DIFFERENT ATTRIBUTES. WE SUGGEST THAT YOU CREATE A CONNECTION
            '   INFORMATION OBJECT WITH THE DESIRED PROPERTY BAGS THAT CAN BE EXAMINED
            '   IN THE DEBUG WINDOWS.

            crPropertyBag.Add("Connect Timeout", "0")
            crPropertyBag.Add("General Timeout", "0")
            crPropertyBag.Add("Initial Catalog", "0")
            crPropertyBag.Add("Integrated Security", "0")
            crPropertyBag.Add("Tag with column collation when possible", "0")
            crPropertyBag.Add("Use Encryption for Data", "0")
            ' The Add calls above put each key in the bag with "0", and the With block below
            ' overwrites every one of them. Initial Catalog and Integrated Security get
            ' session-based values there, and Database Type is dropped from the bag.
            crPropertyBag.Remove("Database Type")

            With crPropertyBag
                .Item("Data Source") = Session("gs_ServerName")
                .Item("Locale Identifier") = "1033"
                .Item("OLE DB Services") = "-5"
                .Item("Provider") = "SQLOLEDB"
                .Item("Connect Timeout") = "15"
                .Item("General Timeout") = "0"
                ' Uses the same empty or non-empty rule as QE_DatabaseName below, so the logon
                ' catalog and the entry's database name always agree.
                If fs_ArchiveConnectString = "" Then
                    .Item("Initial Catalog") = Session("gs_InitialCatalog")
                Else
                    .Item("Initial Catalog") = Session("gs_InitialCatalog") & "ARK"
                End If
                ' A UseWinAuth of 0 means SQL logon: Integrated Security is off and the user name
                ' and password are set further down. Any other value turns Integrated Security on
                ' and sets no credentials.
                If Session("UseWinAuth") = 0 Then
                    .Item("Integrated Security") = "0"
                Else
                    .Item("Integrated Security") = "1"
                End If
                .Item("Tag with column collation when possible") = "0"
                .Item("Use Encryption for Data") = "0"
            End With

            ' These attributes sit on the connection entry itself rather than in the property bag,
            ' and they repeat the catalog and server chosen above.
            With crReportConnectionInfos.Item(lInd).Attributes
                If fs_ArchiveConnectString = "" Then
                    .Item("QE_DatabaseName") = Session("gs_InitialCatalog")
                Else
                    .Item("QE_DatabaseName") = Session("gs_InitialCatalog") & "ARK"
                End If
                .Item("QE_ServerDescription") = Session("gs_ServerName")
            End With

            ' Credentials are only set for SQL logon. With Windows authentication, the entry keeps
            ' whatever user name and password it already had.
            If Session("UseWinAuth") = 0 Then
                crReportConnectionInfos.Item(lInd).UserName = Session("gs_saUID")
                crReportConnectionInfos.Item(lInd).Password = Session("gs_saPWD")
            End If

            ' Writes the edited bag back so the replacement connection carries the new logon
            ' properties.
            crConnectionInfo.Attributes.ObjectValue("QE_LogonProperties") = crPropertyBag
            ' crConnectionInfos starts as a fresh collection. After these lines it refers to the
            ' report's own collection, and crConnectionInfo is read again from that collection at
            ' the same index, so the replacement passed below is the report's edited entry.
            crConnectionInfos.Add(crConnectionInfo)
            crConnectionInfos.Item(lInd) = crConnectionInfo
            crConnectionInfos = crReportConnectionInfos
            crConnectionInfo = crConnectionInfos.Item(lInd)
            ' The report's parameter fields are passed as the fields argument of ReplaceConnection
            ' on every pass.
            crDBFields = crReportClientDoc.DataDefController.DataDefinition.ParameterFields

            'The table locations have been set, now the tables we want
            'in the report are passed to the ReportClientDocument (RAS) for replacement
            crReportClientDoc.DatabaseController.ReplaceConnection(crNewConnectionInfo, crConnectionInfo, crDBFields, 4)

        Next

    End Sub

    ''' <summary>
    ''' Chooses the report file and stores its full path in Session("Report_Name"), then returns
    ''' True. It returns False only when the page was not called from invoice review and no bill is
    ''' selected; in that case it shows a message and hides the viewer. From invoice review, the
    ''' path depends on the provider, the contract type and whether the project uses a custom
    ''' invoice file.
    ''' </summary>
    Private Function ff_SetReportFile() As Boolean
        If Session("CalledFrom") = "Billing\InvReview.aspx" Then
            ' Joint is checked before manual, so a bill flagged as both is treated as JOINT. With
            ' neither flag set, the existing IR_ContractType is kept.
            If Session("IR_IsJointInv") = True Then
                Session("IR_ContractType") = "JOINT"
            ElseIf Session("IR_IsManualInv") = True Then
                Session("IR_ContractType") = "MANUAL"
            End If
            ' UCase makes this provider test case-insensitive. The SQL branch picks the "(sql)"
            ' default files.
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                'check to see if project is using custom invoice file
                If Session("IR_ContractType") = "Hourly" Or Session("IR_ContractType") = "Hourly Not to Exceed" Then
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        ' When the provider is stored as "SQL", CheckFileExists adds "(SQL)" to
                        ' the custom name, so "MyInvoice.rpc" becomes "MyInvoice(SQL).rpc", and it
                        ' may search Reports(SQL) subfolders. If nothing is found, it returns
                        ' message text instead of a path; that text fails the File.Exists test
                        ' below, so the default hourly file is used.
                        Session("Report_Name") = CheckFileExists(Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile"))
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Hourly Invoices\Hourly Invoice(sql).rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Hourly Invoices\Hourly Invoice(sql).rpc"
                    End If
                ElseIf Session("IR_ContractType") = "Fixed" Or Session("IR_ContractType") = "Recurring" Or Session("IR_ContractType") = "Recurring With Cap" Or Session("IR_ContractType") = "Recurring + Expense" Then
                    'check to see if project is using custom invoice file
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        ' Custom files for the other contract types are used exactly as named,
                        ' with no "(SQL)" suffix and no subfolder search. A missing file falls
                        ' back to that type's default.
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Fixed Invoices\Fixed Invoice(sql).rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Fixed Invoices\Fixed Invoice(sql).rpc"
                    End If
                ElseIf Session("IR_ContractType") = "JOINT" Then
                    'check to see if project is using custom invoice file
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Joint Invoices\Joint Invoice(sql).rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Joint Invoices\Joint Invoice(sql).rpc"
                    End If

                ElseIf Session("IR_ContractType") = "MANUAL" Then
                    'check to see if project is using custom invoice file
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice(sql).rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice(sql).rpc"
                    End If
                Else
                    ' Any contract type not matched above, including an empty one, defaults to the
                    ' Manual invoice.
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice(sql).rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice(sql).rpc"
                    End If

                End If
            Else
                'check to see if project is using custom invoice file
                If Session("IR_ContractType") = "Hourly" Or Session("IR_ContractType") = "Hourly Not to Exceed" Then
                    'check to see if project is using custom invoice file
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Hourly Invoices\Hourly Invoice.rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Hourly Invoices\Hourly Invoice.rpc"
                    End If

                ElseIf Session("IR_ContractType") = "Fixed" Or Session("IR_ContractType") = "Recurring" Or Session("IR_ContractType") = "Recurring With Cap" Or Session("IR_ContractType") = "Recurring + Expense" Then
                    'check to see if project is using custom invoice file
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        ' In this non-SQL branch, CheckFileExists adds no "(SQL)" suffix. It only
                        ' searches the Reports subfolders when the custom file is missing.
                        Session("Report_Name") = CheckFileExists(Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile"))
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Fixed Invoices\Fixed Invoice.rpc"
                        End If
                    Else
                        ' The default Fixed file also goes through CheckFileExists, with no
                        ' File.Exists fallback after it. Report_Name therefore holds either a
                        ' path, possibly found in a Reports subfolder, or the message text that
                        ' CheckFileExists returns.
                        Session("Report_Name") = CheckFileExists(Request.PhysicalApplicationPath & "\Invoices\Fixed Invoices\Fixed Invoice.rpc")
                    End If
                ElseIf Session("IR_ContractType") = "JOINT" Then
                    'check to see if project is using custom invoice file
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Joint Invoices\Joint Invoice.rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Joint Invoices\Joint Invoice.rpc"
                    End If

                ElseIf Session("IR_ContractType") = "MANUAL" Then
                    'check to see if project is using custom invoice file
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice.rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice.rpc"
                    End If

                Else
                    If Session("IR_ProjectInvoiceType") = "Custom" Then
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\" & Session("IR_ProjectInvoiceFile")
                        If Not IO.File.Exists(Session("Report_Name")) Then
                            Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice.rpc"
                        End If
                    Else
                        Session("Report_Name") = Request.PhysicalApplicationPath & "\Invoices\Manual Invoices\Manual Invoice.rpc"
                    End If

                End If
            End If
        Else
            ' A missing session value concatenates to an empty string, so an absent or blank ID
            ' also stops here.
            If (Session("BR_TEDProjectID") & "").Trim = "" Then
                Label1.Text = "Please select a Bill before printing"
                CrystalReportViewer1.Visible = False
                Return False
            End If
            If UCase(Session("gs_DataProvider")) = "SQL" Then
                ' Bill review always uses the Bill Review Details layout, choosing the "(sql)"
                ' variant by the same provider test used for invoices.
                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports(SQL)\Billing\Bill Review Details(sql).rpl"
            Else

                Session("Report_Name") = Request.PhysicalApplicationPath & "\Reports\Billing\Bill Review Details.rpl"
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scans crReportDocument's formula fields in order for a name equal to FormulaName. It stops
    ''' at the first match and returns False when no field matches. A report must already be loaded
    ''' into crReportDocument.
    ''' </summary>
    Private Function ChkFieldinReport(ByVal FormulaName As String) As Boolean
        Dim fieldName As String = String.Empty
        Dim Found As Boolean
        For Each fld As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinition In crReportDocument.DataDefinition.FormulaFields
            fieldName = fld.Name
            If fieldName = FormulaName Then
                Found = True
                Exit For
            End If
        Next

        If Found Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks for FileName in each immediate subfolder of RootDir, but not in RootDir itself or at
    ''' deeper levels, and returns the first path that exists or an empty string. FileName is
    ''' appended directly to the folder path, so it must start with a backslash. For example,
    ''' RootDir "C:\App\Reports\" with subfolder "C:\App\Reports\Billing" and FileName "\Bill.rpl"
    ''' checks "C:\App\Reports\Billing\Bill.rpl".
    ''' </summary>
    Private Function GetCorrectPath(ByVal RootDir As String, ByVal FileName As String) As String
        Dim crPath As String = ""

        If Directory.Exists(RootDir) Then
            Dim blnFound As Boolean = False
            For Each dir As String In Directory.GetDirectories(RootDir)
                crPath = dir & FileName
                blnFound = File.Exists(crPath)
                If blnFound Then
                    Exit For
                End If
            Next

            ' crPath still holds the last candidate tried even when nothing matched, so the flag,
            ' not crPath, tells whether the file was found.
            If blnFound = False Then
                Return String.Empty
            Else
                Return crPath
            End If
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Turns a requested report path into one that exists. It adds "(SQL)" for the SQL provider,
    ''' then, if that file is missing, searches the subfolders of Reports(SQL) or Reports for the
    ''' same file name. It returns the found path, an empty string for empty input, or a multi-line
    ''' message when nothing is found, so callers tell success apart with File.Exists rather than by
    ''' testing for empty.
    ''' </summary>
    Private Function CheckFileExists(ByVal pReportFileWithPath As String) As String
        ' Just add (sql) to report file if it is sql
        If Session("gs_DataProvider") = "SQL" Then pReportFileWithPath = AppendSQLToFile(pReportFileWithPath)

        ' AppendSQLToFile returns "" both for empty input and for a path it could not parse, so
        ' this check covers either case.
        If pReportFileWithPath = "" Then
            Return ""
        End If

        Dim FileToCheck As String = pReportFileWithPath

        If Not File.Exists(FileToCheck) Then
            Dim ReportfilefoundinSubfolder As String

            If Session("gs_DataProvider") = "SQL" Then
                ' The substring starts at the last backslash and keeps it, which GetCorrectPath
                ' needs to join the name onto a folder. For "C:\App\Invoices\Fixed.rpc" it passes
                ' "\Fixed.rpc".
                ReportfilefoundinSubfolder = GetCorrectPath(Request.PhysicalApplicationPath & "\Reports(SQL)\", _
                                                            FileToCheck.Substring(FileToCheck.LastIndexOf("\")))
            Else
                ReportfilefoundinSubfolder = GetCorrectPath(Request.PhysicalApplicationPath & "\Reports\", _
                                                            FileToCheck.Substring(FileToCheck.LastIndexOf("\")))
            End If

            If ReportfilefoundinSubfolder <> "" Then
                FileToCheck = ReportfilefoundinSubfolder
            Else
                ' The message takes the place of the path as the return value. Its text is not an
                ' existing file, which is how the File.Exists checks in ff_SetReportFile detect
                ' the failure.
                Dim ErrorMsg As String = " BillQuick could not locate the following file" & vbLf & vbLf

                ErrorMsg &= FileToCheck & vbLf & vbLf

                ErrorMsg &= " Please make sure the Project or Global settings are pointing" & vbLf
                ErrorMsg &= " to the correct file." & vbLf & vbLf
                Return ErrorMsg
            End If
        End If

        Return FileToCheck
    End Function
    ''' <summary>
    ''' Inserts "(SQL)" before the extension unless the base name already ends with it in any letter
    ''' case, keeping the folder and extension unchanged. Returns "" for empty input or when one of
    ''' the Path calls throws.
    ''' </summary>
    Private Function AppendSQLToFile(ByVal pReportFileWithPath As String) As String
        ' If sql does NOT already exist in report name, (add it)
        If pReportFileWithPath = "" Then
            Return ""
        End If

        Dim FileToReturn As String
        Try
            ' EndsWith ignores case here, so "Fixed(sql).rpc" is left as is.
            ' "Fixed.rpc" becomes "Fixed(SQL).rpc", and "Fixed(SQL).rpc" is left as is.
            If Not Path.GetFileNameWithoutExtension(pReportFileWithPath).EndsWith("(SQL)", StringComparison.OrdinalIgnoreCase) Then
                ' GetDirectoryName returns the folder without a trailing separator, so a backslash
                ' is added back between the folder and the name.
                FileToReturn = Path.GetDirectoryName(pReportFileWithPath) & "\" & _
                               Path.GetFileNameWithoutExtension(pReportFileWithPath) & _
                               "(SQL)" & Path.GetExtension(pReportFileWithPath)
            Else
                FileToReturn = pReportFileWithPath
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return FileToReturn
    End Function
End Class
