Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Partial Public Class mTE2
    Inherits System.Web.UI.Page
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strSQL As String
        Dim cnGlobal As OleDbConnection
        Dim dt As DataTable

        ' fill project
        strSQL = "SELECT ProjectID + ' | ' + ProjectName AS ID FROM Project WHERE ProjectStatus='Active';"
        cnGlobal = (Session("cnGlobal"))
        dt = gf_GetDataTable(cnGlobal, strSQL, 1, 5000, 5000, True)
        ' When no table comes back, the list keeps whatever items it already holds.
        If Not dt Is Nothing Then
            ddProjID.DataSource = dt
            ' Text and value are both the combined "ID | Name" string, so project "P7" named
            ' "Survey" becomes "P7 | Survey"; code reading the selection must split on " | " to
            ' get the ID back.
            ddProjID.DataTextField = "ID"
            ddProjID.DataValueField = "ID"
            ddProjID.DataBind()
        End If

        ' fill activity
        strSQL = "SELECT ActivityID + ' | ' + ActivityDescription AS ID FROM Activity WHERE IsInActive is NULL or IsInActive=0;"
        ' Activities whose IsInActive is NULL count as active, the same as 0.
        cnGlobal = (Session("cnGlobal"))
        dt = gf_GetDataTable(cnGlobal, strSQL, 1, 5000, 5000, True)
        If Not dt Is Nothing Then
            ddActID.DataSource = dt
            ddActID.DataTextField = "ID"
            ddActID.DataValueField = "ID"
            ddActID.DataBind()
        End If

    End Sub

    Protected Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click

    End Sub
End Class
