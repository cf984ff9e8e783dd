' Stand-in for the outside report renderer (CrystalDecisions.CrystalReports.Engine and .Shared), which
' can't be had here. Only the members the code calls. A ReportDocument keeps what the code hands it
' (report file, formula texts, selection formula, logon and export options) and writes that out as a
' plain HTML table (viewer or Export to a disk file). .rpt files are not read: a report has no tables,
' sections or formula fields of its own, and Load of a missing file does not fail.

Namespace Global.CrystalDecisions.Shared
    Public Enum ReportObjectKind
        TextObject
        SubreportObject
    End Enum

    Public Enum ExportFormatType
        NoFormat
        PortableDocFormat
    End Enum

    Public Enum ExportDestinationType
        NoDestination
        DiskFile
        MicrosoftMail
    End Enum

    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
        Public Property UserID As String = ""
        Public Property Password As String = ""
    End Class

    Public Class TableLogOnInfo
        Public Property TableName As String = ""
        Public Property ConnectionInfo As New ConnectionInfo
    End Class

    Public Class TableLogOnInfos
        Inherits ObjectModel.Collection(Of TableLogOnInfo)
    End Class

    Public Class ExportOptions
        Public Property DestinationOptions As Object
        Public Property ExportFormatType As ExportFormatType
        Public Property ExportDestinationType As ExportDestinationType
    End Class

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String = ""
    End Class

    Public Class MicrosoftMailDestinationOptions
        Public Property MailToList As String = ""
        Public Property MailCCList As String = ""
        Public Property MailSubject As String = ""
        Public Property MailMessage As String = ""
    End Class
End Namespace

Namespace Global.CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Public Property FileName As String = ""
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Public ReadOnly Property ExportOptions As New Global.CrystalDecisions.Shared.ExportOptions
        Public ReadOnly Property ReportClientDocument As New Global.CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument

        ''' <summary>
        ''' Load only records the name here, so a missing or unreadable file does not fail. The real
        ''' ReportDocument.Load throws when it cannot open the report.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            Me.FileName = filename
        End Sub

        ''' <summary>
        ''' Close does nothing in this stub, whereas the real one releases the loaded report.
        ''' </summary>
        Public Sub Close()
        End Sub

        ' Writes the report (as ToHtml) to the export destination.
        Public Sub Export()
            ' Only DiskFile is handled, and it writes the HTML from ToHtml whatever
            ' ExportFormatType says. The real Export renders in the chosen format and supports
            ' other destinations, which throw NotSupportedException here.
            Select Case ExportOptions.ExportDestinationType
                Case Global.CrystalDecisions.Shared.ExportDestinationType.DiskFile
                    Dim file As String = CType(ExportOptions.DestinationOptions, Global.CrystalDecisions.Shared.DiskFileDestinationOptions).DiskFileName
                    IO.File.WriteAllText(file.Replace("\"c, IO.Path.DirectorySeparatorChar), ToHtml())
                Case Else
                    Throw New NotSupportedException("Export destination " & ExportOptions.ExportDestinationType.ToString() & " is not available here.")
            End Select
        End Sub

        ' The report as a plain HTML table: file, selection formula, formula fields, then each table's logon server.
        Public Function ToHtml() As String
            Dim sb As New Text.StringBuilder("<table border=""1"">")
            Dim row = Sub(k As String, v As String) sb.Append("<tr><th>" & Global.System.Web.HttpUtility.HtmlEncode(k) & "</th><td>" & Global.System.Web.HttpUtility.HtmlEncode(v) & "</td></tr>")
            row("Report", FileName)
            row("Selection formula", DataDefinition.RecordSelectionFormula)
            For Each f As FormulaFieldDefinition In DataDefinition.FormulaFields
                row("@" & f.Name, f.Text)
            Next
            For Each t As Table In Database.Tables
                row(t.Name, t.LogOnInfo.ConnectionInfo.ServerName)
            Next
            Return sb.Append("</table>").ToString()
        End Function
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class Tables
        Inherits ObjectModel.Collection(Of Table)
    End Class

    Public Class Table
        Public Property Name As String = ""
        Public Property LogOnInfo As New Global.CrystalDecisions.Shared.TableLogOnInfo

        Public Sub ApplyLogOnInfo(ByVal info As Global.CrystalDecisions.Shared.TableLogOnInfo)
            LogOnInfo = info
        End Sub
    End Class

    Public Class DataDefinition
        Public Property RecordSelectionFormula As String = ""
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    ' A formula named by the code is kept (added on first use), since the report file is not read.
    Public Class FormulaFieldDefinitions
        Inherits ObjectModel.Collection(Of FormulaFieldDefinition)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As FormulaFieldDefinition
            Get
                For Each f As FormulaFieldDefinition In Me
                    If String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase) Then Return f
                Next
                Dim n As New FormulaFieldDefinition With {.Name = name}
                Add(n)
                Return n
            End Get
        End Property
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String = ""
        Public Property Text As String = ""
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New Sections
    End Class

    Public Class Sections
        Inherits ObjectModel.Collection(Of Section)
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New ReportObjects
    End Class

    Public Class ReportObjects
        Inherits ObjectModel.Collection(Of ReportObject)
    End Class

    Public Class ReportObject
        Public Overridable ReadOnly Property Kind As Global.CrystalDecisions.Shared.ReportObjectKind = Global.CrystalDecisions.Shared.ReportObjectKind.TextObject
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Public Property SubreportName As String = ""

        Public Overrides ReadOnly Property Kind As Global.CrystalDecisions.Shared.ReportObjectKind
            Get
                Return Global.CrystalDecisions.Shared.ReportObjectKind.SubreportObject
            End Get
        End Property

        ''' <summary>
        ''' This returns an empty document named after the argument. The real OpenSubreport returns
        ''' the named subreport taken from the loaded main report.
        ''' </summary>
        Public Function OpenSubreport(ByVal name As String) As ReportDocument
            Return New ReportDocument With {.FileName = name}
        End Function
    End Class
End Namespace
