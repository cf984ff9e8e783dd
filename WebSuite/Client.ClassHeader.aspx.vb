Imports Microsoft.VisualBasic
Imports System.Web.Mail
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Partial Public Class Client
    Inherits System.Web.UI.Page


End Class
