Imports Crystaldecisions.Crystalreports.Engine
Imports Crystaldecisions.ReportSource
Imports Crystaldecisions.Shared
Imports Crystaldecisions.ReportAppServer
Imports System.Data.OleDb
Imports DRARARA.functions
Imports ProvensingEngine
Imports System.Web.UI
Imports Jayrock.Json
Imports System.Web.UI.WebControls


Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Each Protected WithEvents field is bound to the server control in the markup that has the
    ''' same ID. If a field is renamed here but the control is not, or the other way round, the
    ''' field stays Nothing or the page fails to build. WithEvents lets Handles clauses attach
    ''' server event handlers to these fields.
    ''' </summary>
    Protected WithEvents gridProject As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' btnGeneral through btnOptions are Panels, not buttons, so they raise no server Click event
    ''' of their own.
    ''' </summary>
    Protected WithEvents btnGeneral As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnBilling As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnAccount As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnOptions As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' LinkButtons post the form back through a script call rendered into their href, so they work
    ''' only with script enabled. Their Click and Command events are raised on the server during
    ''' postback event handling, after Load.
    ''' </summary>
    Protected WithEvents lnkProjHistory As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkProjJournal As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' Setting Visible to False on a Panel stops it and every control inside it from rendering, but
    ''' the child controls still exist on the server and keep their view state.
    ''' </summary>
    Protected WithEvents pnlTab As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' HiddenField1 is declared as a TextBox, not a HiddenField, so its value is posted back like
    ''' any other text box.
    ''' </summary>
    Protected WithEvents HiddenField1 As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtpnl and txtTemp are ordinary TextBoxes. On postback their Text is whatever the browser
    ''' sent, which may differ from what the server last set if script changed it.
    ''' </summary>
    Protected WithEvents txtpnl As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTemp As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Close, Cancel, Help, Print, Delete, New, Save, Update, Clone and Group each come as a
    ''' separate LinkButton and ImageButton. A server handler reacts to both only if its Handles
    ''' clause names both controls.
    ''' </summary>
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkCancel As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkPrint As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkDelete As Global.System.Web.UI.WebControls.LinkButton
    ''' <summary>
    ''' ImageButton Click passes ImageClickEventArgs with the X and Y of the click inside the image.
    ''' That type derives from EventArgs, so one handler declared with EventArgs can serve the image
    ''' and link pair together.
    ''' </summary>
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdCancel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdPrint As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdDelete As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkNew As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdNew As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkSave As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdSave As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents cmdUpdate As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkUpdate As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdHelp As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' cmdFind is a plain Button, which renders as a submit input by default, unlike the image and
    ''' link buttons around it.
    ''' </summary>
    Protected WithEvents cmdFind As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' txtFind arrives as raw text. Any search built from it must treat it as user input of any
    ''' length, including an empty box.
    ''' </summary>
    Protected WithEvents txtFind As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lnkClone As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdClone As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lnkGroup As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents cmdGroup As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' A DropDownList gets back its posted selection only if its items exist again, rebuilt or kept
    ''' in view state, before the posted value is applied. SelectedIndexChanged fires at once only
    ''' with AutoPostBack; otherwise it waits for the next postback.
    ''' </summary>
    Protected WithEvents ddRows As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' CheckedChanged on chkFilters and chkShowActive likewise fires on the next postback unless
    ''' AutoPostBack is set. Checked always reflects the posted state.
    ''' </summary>
    Protected WithEvents chkFilters As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkShowActive As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents pnlBottom As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' txtProjPercentComplete holds text, not a number. Converting an empty or non-numeric value
    ''' with CDbl or Double.Parse throws, so such a conversion needs a guard or TryParse.
    ''' </summary>
    Protected WithEvents txtProjPercentComplete As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' lblProjSettelement and txtProjectSettelementAmt are spelled as they stand, and the markup
    ''' IDs must match that spelling.
    ''' </summary>
    Protected WithEvents lblProjSettelement As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtProjectSettelementAmt As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtMangr and txtClientAjax are TextBoxes, so only their posted text reaches the server, not
    ''' any key a browser-side list might have chosen.
    ''' </summary>
    Protected WithEvents txtMangr As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtClientAjax As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' listlinkMgr and lnklistClient are LinkButtons and post back like the other link buttons.
    ''' </summary>
    Protected WithEvents listlinkMgr As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnklistClient As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents txtStreet2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblStreet2 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' lblProject and lblProjCode are true Labels. A Label renders as a span and posts nothing
    ''' back, so its Text after postback comes only from view state.
    ''' </summary>
    Protected WithEvents lblProject As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjCode As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' txtCode and txtPhase are separate from txtProjPhase further down, and a change to one does
    ''' not touch the other.
    ''' </summary>
    Protected WithEvents txtCode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblProjPhase As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPhase As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjState As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjZip As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label14 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' lblEstimate here and lbEstimate further down are two distinct Labels whose IDs differ by one
    ''' letter.
    ''' </summary>
    Protected WithEvents lblEstimate As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' cmbContractType and cmbStatus give SelectedValue as a string, and any numeric key taken from
    ''' them needs conversion.
    ''' </summary>
    Protected WithEvents cmbContractType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label16 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label17 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label18 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjDueDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmbStatus As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' txtContractAmt, txtExpAmt and txtLaborAmt give amounts as text. Parsing them follows the
    ''' thread's culture, so a decimal comma or point is read according to that culture.
    ''' </summary>
    Protected WithEvents txtContractAmt As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' lblID is a TextBox despite its prefix. Its content is posted back and restored from the
    ''' posted form on each postback.
    ''' </summary>
    Protected WithEvents lblID As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The address and name TextBoxes from txtName to txtOther4 post their text back on every
    ''' request.
    ''' </summary>
    Protected WithEvents txtName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStreet As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCountry As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCity As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtZip As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPONumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label20 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label21 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' txtMemo and txtMenoOnInvoice are two distinct TextBoxes, and txtMenoOnInvoice keeps its
    ''' spelling.
    ''' </summary>
    Protected WithEvents txtMemo As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' ChkSameasClient is a CheckBox. Any copying of client values into the address fields has to
    ''' be done by code, since the control itself only posts a checked state.
    ''' </summary>
    Protected WithEvents ChkSameasClient As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' The due date and the start date are each split over day, month and year DropDownLists.
    ''' Joining day 31 with month 2 through New Date throws ArgumentOutOfRangeException. DateSerial
    ''' instead rolls the surplus days into the next month.
    ''' </summary>
    Protected WithEvents cmbDDDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbDDMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbDDYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbStartDay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbStartMonth As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbStartYear As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label23 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' lnk_onflyClient is a LinkButton, while imgList and imgLstClient are Images and raise no
    ''' server events.
    ''' </summary>
    Protected WithEvents lnk_onflyClient As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents imgList As Global.System.Web.UI.WebControls.Image
    Protected WithEvents Label30 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label31 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtExpAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLaborAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents imgLstClient As Global.System.Web.UI.WebControls.Image
    Protected WithEvents txtState As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label25 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTrigType As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ddProjectTerm and ddProjectCurrency also give SelectedValue as a string. If their items are
    ''' missing when a value is set, setting SelectedValue to a value not in the list throws.
    ''' </summary>
    Protected WithEvents ddProjectTerm As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label24 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ddProjectCurrency As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label51 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label19 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label22 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label26 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label27 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label28 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label29 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label32 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label33 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label34 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' txtInvFile, txtJointFile, txtStatFile and txtMIFile are TextBoxes, not FileUpload controls.
    ''' Only a path or name typed or set by script reaches the server, never file contents.
    ''' </summary>
    Protected WithEvents txtInvFile As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtJointFile As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtStatFile As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMIFile As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label35 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label36 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label37 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label38 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label39 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' mskRecurring and mskRetainerAmt are plain TextBoxes. Any input mask exists only in the
    ''' browser, and the server receives the raw text, which may be empty or malformed.
    ''' </summary>
    Protected WithEvents mskRecurring As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' cmbFreq selects against mskRecurring. Both values arrive independently, so code reading one
    ''' cannot assume the other was filled.
    ''' </summary>
    Protected WithEvents cmbFreq As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label40 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label41 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label42 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' cmbBudget, cmbFS2, cmbFSExp2, cmbContact2 and cmbDFS2 are DropDownLists with the same
    ''' posting rules as the other combo boxes.
    ''' </summary>
    Protected WithEvents cmbBudget As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbFS2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmbFSExp2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label43 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label44 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label45 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' txtProfileCode is a TextBox whose text is posted back unchanged.
    ''' </summary>
    Protected WithEvents txtProfileCode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents cmbContact2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents mskRetainerAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label46 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmbDFS2 As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lbEstimate As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ddlEstimate is a DropDownList separate from the estimate labels.
    ''' </summary>
    Protected WithEvents ddlEstimate As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblTriggerType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTriggerValue As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' ddlTriggerType and txtTriggerValue are posted together, and txtTriggerValue arrives as text
    ''' whatever type is chosen.
    ''' </summary>
    Protected WithEvents ddlTriggerType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtTriggerValue As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' SendInvoiceToContacts is a CheckBox even though its ID has no prefix.
    ''' </summary>
    Protected WithEvents SendInvoiceToContacts As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' The Browse controls are Images, which raise no server events, so a click on them can only be
    ''' handled in the browser.
    ''' </summary>
    Protected WithEvents cmdBrowseInv As Global.System.Web.UI.WebControls.Image
    ''' <summary>
    ''' cmdBrowseJoint, cmdBrowseStat and cmdBrowseMI are Images like cmdBrowseInv.
    ''' </summary>
    Protected WithEvents cmdBrowseJoint As Global.System.Web.UI.WebControls.Image
    Protected WithEvents cmdBrowseStat As Global.System.Web.UI.WebControls.Image
    Protected WithEvents cmdBrowseMI As Global.System.Web.UI.WebControls.Image
    ''' <summary>
    ''' ddInvType, ddJointType, ddStatType and ddMIType sit beside the four file TextBoxes. Each
    ''' posts its own selection independently of the text next to it.
    ''' </summary>
    Protected WithEvents ddInvType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddJointType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddStatType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddMIType As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Panel2, Panel3 and Panel4 are containers that render as div elements. Hiding one hides every
    ''' control inside it.
    ''' </summary>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents Label47 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The billed, paid, owed, cost and hour figures from here down are TextBoxes despite the lbl
    ''' prefix. The markup controls with these IDs must also be TextBoxes, and their values come
    ''' back with every postback.
    ''' </summary>
    Protected WithEvents lblTotAmtBilled As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label48 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' lblGrossBilled, lblBillAmt and the earned value boxes post back like lblTotAmtBilled. Read
    ''' on postback, their Text is the browser's copy, not a fresh figure.
    ''' </summary>
    Protected WithEvents lblGrossBilled As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label49 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblBillAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label50 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEarnedValue As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label52 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblEarnedValuePercent As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' lblServiceAmtBilledToDt and lblExpenseAmtBilledToDt are TextBoxes, so a user can edit their
    ''' text before posting unless the markup makes them read-only.
    ''' </summary>
    Protected WithEvents lblServiceAmtBilledToDt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label53 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label54 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label55 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label56 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label57 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label58 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label59 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label60 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The labour, expense and total cost boxes hold formatted text. Reading them back as numbers
    ''' requires parsing in the thread's culture, and a formatted currency symbol makes plain
    ''' Double.Parse fail.
    ''' </summary>
    Protected WithEvents lblNetLaborCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblExtraLaborCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotLbrCostAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNonReimbExpCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblReimbExpCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotExpCostAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotalCost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label61 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label62 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label63 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label64 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label65 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label66 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label67 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label68 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label69 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label70 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label71 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label72 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label73 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' LblTotalAHours starts with a capital L. VB identifiers ignore case, so no other field in
    ''' this class may differ from it only by case.
    ''' </summary>
    Protected WithEvents LblTotalAHours As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LblTotalBHours As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The retainer, billable, paid and owed boxes down to lblTotalAmtOwed follow the same TextBox
    ''' posting rules as the cost boxes above.
    ''' </summary>
    Protected WithEvents lblRetUsed As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNetLaborBillAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblExtraLaborAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotLbrBillAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblProjRetainerAvl As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotExpBillAmt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotAmtBillable As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblExpenseAmtBilledToDt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblRetainerPaid As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotAmtPaid As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTotalAmtOwed As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' btnPrint is a real ImageButton, unlike the btn Panels at the top, and it raises a server
    ''' Click.
    ''' </summary>
    Protected WithEvents btnPrint As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Linkbutton1 is a LinkButton with the designer's default ID.
    ''' </summary>
    Protected WithEvents Linkbutton1 As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label74 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' lblCliRetainerAvl is a TextBox like lblProjRetainerAvl.
    ''' </summary>
    Protected WithEvents lblCliRetainerAvl As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' The option CheckBoxes from chkProjectMemo to chkSkipELEval each post only a checked or
    ''' cleared state. A CheckBox that is hidden or disabled posts nothing, and so reads as cleared
    ''' on postback.
    ''' </summary>
    Protected WithEvents chkProjectMemo As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkAlwaysShowBR As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkTaxExempted As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label75 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label76 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' MainExpenseTax and MainServiceTax are TextBoxes without prefix and arrive as text.
    ''' </summary>
    Protected WithEvents MainExpenseTax As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblProjMET As Global.System.Web.UI.WebControls.Label
    Protected WithEvents chkautoappTE As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkautoappEL As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkJoint_Invoice As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkEmail_Invoice As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkUseEmpfromBudg As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkUse_ECfromBudgetOnly As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkUse_ACfromBudgetOnly As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkACRateSwitch As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkUnPostTEEL As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkStopatLimit As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSkipELEval As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' chkProjectIsPhase, txtPhasePercent and txtPhaseDescription arrive together, but nothing in
    ''' the controls ties them. txtPhasePercent text may be filled whatever the checkbox state.
    ''' </summary>
    Protected WithEvents chkProjectIsPhase As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label77 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPhasePercent As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label78 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPhaseDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label79 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label80 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' chkSkipTEEval sits apart from chkSkipELEval in the declaration order. Declaration order here
    ''' has no effect on binding or on the order events fire.
    ''' </summary>
    Protected WithEvents chkSkipTEEval As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents Label81 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label82 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label83 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' txtInterestDays and txtInterestMonthly are TextBoxes, and converting empty text with CInt or
    ''' CDbl throws InvalidCastException.
    ''' </summary>
    Protected WithEvents txtInterestDays As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label84 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label85 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtInterestMonthly As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label86 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjMST As Global.System.Web.UI.WebControls.Label
    Protected WithEvents MainServiceTax As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label87 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label88 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' lblProjOther7 to lblProjOther5 are declared in reverse order. Binding is by ID alone, so the
    ''' order is harmless.
    ''' </summary>
    Protected WithEvents lblProjOther7 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblProjOther5 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' txtOther5 to txtOther7 extend txtOther1 to txtOther4 and post back the same way.
    ''' </summary>
    Protected WithEvents txtOther5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOther7 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label89 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' chkCtrlHrs and chkCtrlUnits are separate CheckBoxes, so both can be checked at once.
    ''' </summary>
    Protected WithEvents chkCtrlHrs As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkCtrlUnits As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' txtProjPhase is distinct from txtPhase and chkProjectIsPhase, and no code here links their
    ''' values.
    ''' </summary>
    Protected WithEvents txtProjPhase As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' lstProject is a LinkButton despite its prefix.
    ''' </summary>
    Protected WithEvents lstProject As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents Label15 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtMenoOnInvoice As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Panel4 contains whatever the markup places in it. Its Visible setting governs the rendering
    ''' of those children.
    ''' </summary>
    Protected WithEvents Panel4 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' txtDecPlaces is a HiddenField despite the txt prefix. It renders as a hidden input, so
    ''' browser script can read and change it, and the posted value replaces the server value on
    ''' postback.
    ''' </summary>
    Protected WithEvents txtDecPlaces As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Web Forms allows only one server-side form per page, and every posting control above must
    ''' sit inside it.
    ''' </summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' designerPlaceholderDeclaration is Private, so it is not bound to any markup control. It
    ''' stays Nothing unless assigned.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' A new Page instance is built for each request, so fs_MaxRecords starts at zero every time.
    ''' Its value survives a postback only if it is stored in view state, session or the form.
    ''' </summary>
    Private fs_MaxRecords As Integer
    ''' <summary>
    ''' dAdapterDest is Nothing until assigned in the current request, and like fs_MaxRecords it is
    ''' lost when the request ends. An OleDbDataAdapter Fill opens and closes its connection itself
    ''' if that connection is closed.
    ''' </summary>
    Private dAdapterDest As OleDbDataAdapter


End Class
