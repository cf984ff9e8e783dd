Option Strict On
Option Explicit On


Partial Public Class VendorClone
End Class
