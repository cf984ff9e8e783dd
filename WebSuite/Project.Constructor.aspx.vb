' Part of the Project web page, which requests session state, with an empty constructor and two
' DataTable fields created empty for each page instance.
Imports System.Web
Imports System.Data
Imports System.Data.Common
Imports BizObj


Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
    End Sub

#Region "Public Variables"
    Dim dt As New DataTable 'data table results
    Dim f_dtProject As New DataTable

#End Region

#Region "Button Declaration"

#End Region

End Class
