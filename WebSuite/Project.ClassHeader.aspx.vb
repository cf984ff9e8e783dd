Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationManager
Imports System.Web.HttpServerUtility
Imports System.Web.UI

Partial Public Class Project
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState



End Class
