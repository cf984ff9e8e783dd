Partial Public Class MoreReports

    '''<summary>
    '''tv control.
    '''</summary>
    Protected WithEvents tv As Global.System.Web.UI.WebControls.TreeView

    '''<summary>
    '''Panel1 control.
    '''</summary>
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''cmbDate1 control.
    '''</summary>
    Protected WithEvents cmbDate1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbField1 control.
    '''</summary>
    Protected WithEvents cmbField1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''dateFrom1 control.
    '''</summary>
    Protected WithEvents dateFrom1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''dateTo1 control.
    '''</summary>
    Protected WithEvents dateTo1 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chk1 control.
    '''</summary>
    Protected WithEvents chk1 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''opt1a control.
    '''</summary>
    Protected WithEvents opt1a As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''opt1o control.
    '''</summary>
    Protected WithEvents opt1o As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''cmbDate2 control.
    '''</summary>
    Protected WithEvents cmbDate2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbField2 control.
    '''</summary>
    Protected WithEvents cmbField2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''dateFrom2 control.
    '''</summary>
    Protected WithEvents dateFrom2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''dateTo2 control.
    '''</summary>
    Protected WithEvents dateTo2 As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chk2 control.
    '''</summary>
    Protected WithEvents chk2 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''opt2a control.
    '''</summary>
    Protected WithEvents opt2a As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''opt2o control.
    '''</summary>
    Protected WithEvents opt2o As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''cmbField3 control.
    '''</summary>
    Protected WithEvents cmbField3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chk3 control.
    '''</summary>
    Protected WithEvents chk3 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Opt3a control.
    '''</summary>
    Protected WithEvents Opt3a As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Opt3o control.
    '''</summary>
    Protected WithEvents Opt3o As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''cmbField4 control.
    '''</summary>
    Protected WithEvents cmbField4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chk4 control.
    '''</summary>
    Protected WithEvents chk4 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Opt4a control.
    '''</summary>
    Protected WithEvents Opt4a As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Opt4o control.
    '''</summary>
    Protected WithEvents Opt4o As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''cmbField5 control.
    '''</summary>
    Protected WithEvents cmbField5 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chk5 control.
    '''</summary>
    Protected WithEvents chk5 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Opt5a control.
    '''</summary>
    Protected WithEvents Opt5a As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Opt5o control.
    '''</summary>
    Protected WithEvents Opt5o As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''cmbField6 control.
    '''</summary>
    Protected WithEvents cmbField6 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chk6 control.
    '''</summary>
    Protected WithEvents chk6 As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Opt6a control.
    '''</summary>
    Protected WithEvents Opt6a As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Opt6o control.
    '''</summary>
    Protected WithEvents Opt6o As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''lblDateFrom control.
    '''</summary>
    Protected WithEvents lblDateFrom As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblDateTo control.
    '''</summary>
    Protected WithEvents lblDateTo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label2 control.
    '''</summary>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label3 control.
    '''</summary>
    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label4 control.
    '''</summary>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label5 control.
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label6 control.
    '''</summary>
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label7 control.
    '''</summary>
    Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label8 control.
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label9 control.
    '''</summary>
    Protected WithEvents Label9 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Label10 control.
    '''</summary>
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtQuery control.
    '''</summary>
    Protected WithEvents txtQuery As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label11 control.
    '''</summary>
    Protected WithEvents Label11 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkAppend control.
    '''</summary>
    Protected WithEvents chkAppend As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''OptQSa control.
    '''</summary>
    Protected WithEvents OptQSa As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''OptQSo control.
    '''</summary>
    Protected WithEvents OptQSo As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''lblReportName control.
    '''</summary>
    Protected WithEvents lblReportName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmbFrom3 control.
    '''</summary>
    Protected WithEvents cmbFrom3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbTo3 control.
    '''</summary>
    Protected WithEvents cmbTo3 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbFrom4 control.
    '''</summary>
    Protected WithEvents cmbFrom4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbTo4 control.
    '''</summary>
    Protected WithEvents cmbTo4 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbFrom5 control.
    '''</summary>
    Protected WithEvents cmbFrom5 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbTo5 control.
    '''</summary>
    Protected WithEvents cmbTo5 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbFrom6 control.
    '''</summary>
    Protected WithEvents cmbFrom6 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbTo6 control.
    '''</summary>
    Protected WithEvents cmbTo6 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Label12 control.
    '''</summary>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Panel2 control.
    '''</summary>
    Protected WithEvents Panel2 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Image1 control.
    '''</summary>
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''cmdViewReports control.
    '''</summary>
    Protected WithEvents cmdViewReports As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lnkHelp control.
    '''</summary>
    Protected WithEvents lnkHelp As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkViewReport control.
    '''</summary>
    Protected WithEvents lnkViewReport As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkClose control.
    '''</summary>
    Protected WithEvents lnkClose As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''cmdClose control.
    '''</summary>
    Protected WithEvents cmdClose As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''Panel3 control.
    '''</summary>
    Protected WithEvents Panel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
