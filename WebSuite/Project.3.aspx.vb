Partial Public Class Project
    Inherits System.Web.UI.Page

End Class
