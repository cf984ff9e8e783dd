' Stand-in for the outside report viewer control (CrystalDecisions.Web), which can't be had here.
' Only the members the code uses. The viewer renders its ReportSource (a stand-in ReportDocument) as the
' plain HTML table of what the code handed the report. It has no toolbar, so its events are never raised.
Namespace Global.CrystalDecisions.Web
    Public Class ViewerEventArgs
        Inherits EventArgs
    End Class

    Public Class DrillEventArgs
        Inherits ViewerEventArgs
    End Class

    Public Class DrillSubreportEventArgs
        Inherits ViewerEventArgs
    End Class

    Public Class NavigateEventArgs
        Inherits ViewerEventArgs
    End Class

    Public Class SearchEventArgs
        Inherits ViewerEventArgs
    End Class

    Public Class ZoomEventArgs
        Inherits ViewerEventArgs
    End Class

    Public Class ReportPartBookmarkNavigationEventArgs
        Inherits ViewerEventArgs
    End Class

    Public Class CrystalReportViewer
        Inherits System.Web.UI.WebControls.WebControl

        Public Property ReportSource As Object
        Public Property HasToggleParameterPanelButton As Boolean = True

        Public Event Drill(ByVal source As Object, ByVal e As DrillEventArgs)
        Public Event DrillDownSubreport(ByVal source As Object, ByVal e As DrillSubreportEventArgs)
        Public Event Navigate(ByVal source As Object, ByVal e As NavigateEventArgs)
        Public Event Search(ByVal source As Object, ByVal e As SearchEventArgs)
        Public Event ViewZoom(ByVal source As Object, ByVal e As ZoomEventArgs)
        Public Event ReportRefresh(ByVal source As Object, ByVal e As ViewerEventArgs)
        Public Event ReportPartBookmarkNavigation(ByVal source As Object, ByVal e As ReportPartBookmarkNavigationEventArgs)

        Protected Overrides ReadOnly Property TagKey As System.Web.UI.HtmlTextWriterTag
            Get
                Return System.Web.UI.HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub RenderContents(ByVal writer As System.Web.UI.HtmlTextWriter)
            Dim doc = TryCast(ReportSource, Global.CrystalDecisions.CrystalReports.Engine.ReportDocument)
            If doc IsNot Nothing Then writer.Write(doc.ToHtml())
        End Sub
    End Class
End Namespace
