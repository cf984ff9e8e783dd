' Copies eighteen project totals (labor, expense, billing, hours, payment and owed amounts) from
' page labels into session state, each under a key matching its label's name, so the figures
' outlast this request. Implementing IRequiresSessionState makes Session writable here.
Imports System.Data.SqlClient
Imports CrystalDecisions.Web
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports System.Math
Imports System.Web

Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Stores the labels' display text, not numbers, so it captures correct totals only when called
    ''' after the labels are filled; each call overwrites the earlier values.
    ''' </summary>
    Private Sub fp_CopySessionVariables()
        Session("lblNetLaborCost") = lblNetLaborCost.Text
        Session("lblExtraLaborCost") = lblExtraLaborCost.Text
        Session("lblTotLbrCostAmt") = lblTotLbrCostAmt.Text
        Session("lblNetLaborBillAmt") = lblNetLaborBillAmt.Text
        Session("lblExtraLaborAmt") = lblExtraLaborAmt.Text
        Session("lblTotLbrBillAmt") = lblTotLbrBillAmt.Text
        Session("lblNonReimbExpCost") = lblNonReimbExpCost.Text
        Session("lblReimbExpCost") = lblReimbExpCost.Text
        Session("lblTotExpCostAmt") = lblTotExpCostAmt.Text
        Session("lblTotalCost") = lblTotalCost.Text
        Session("lblTotExpBillAmt") = lblTotExpBillAmt.Text
        Session("lblTotAmtBillable") = lblTotAmtBillable.Text
        Session("lblTotAmtBilled") = lblTotAmtBilled.Text
        ' The hours keys keep the capital-L spelling of their label names.
        Session("LblTotalAHours") = LblTotalAHours.Text
        Session("LblTotalBHours") = LblTotalBHours.Text
        Session("lblTotAmtPaid") = lblTotAmtPaid.Text
        Session("lblRetainerPaid") = lblRetainerPaid.Text
        Session("lblTotalAmtOwed") = lblTotalAmtOwed.Text
    End Sub

End Class
