' Stand-in for the outside report server client (CrystalDecisions.ReportAppServer.*), which can't be had
' here. Only the members the code calls: connection infos with their property bags, kept as handed over.

Namespace Global.CrystalDecisions.ReportAppServer.ClientDoc
    ''' <summary>
    ''' Keeps connection infos in a plain list on the database controller, with tables and parameter
    ''' fields held as simple collections that are searched by name.
    ''' </summary>
    Public Class ISCDReportClientDocument
        Public ReadOnly Property DatabaseController As New Global.CrystalDecisions.ReportAppServer.Controllers.DatabaseController
        Public ReadOnly Property DataDefController As New Global.CrystalDecisions.ReportAppServer.Controllers.DataDefController
    End Class
End Namespace

Namespace Global.CrystalDecisions.ReportAppServer.Controllers
    Public Class DatabaseController
        Private ReadOnly mConnections As New Global.CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfos
        Public ReadOnly Property Database As New Global.CrystalDecisions.ReportAppServer.DataDefModel.Database

        ''' <summary>
        ''' Ignores the table argument and returns a new list holding every stored connection,
        ''' whereas the real controller returns the connections of the table it is given.
        ''' </summary>
        Public Function GetConnectionInfos(ByVal table As Object) As Global.CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfos
            Dim copy As New Global.CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfos
            For Each c In mConnections
                copy.Add(c)
            Next
            Return copy
        End Function

        ''' <summary>
        ''' Ignores parameterFields and options, so no database check is made whatever options are
        ''' passed; the real controller verifies the database unless crDBOptionDoNotVerifyDB is set.
        ''' </summary>
        Public Sub ReplaceConnection(ByVal oldConnection As Global.CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo, ByVal newConnection As Global.CrystalDecisions.ReportAppServer.DataDefModel.ConnectionInfo, ByVal parameterFields As Global.CrystalDecisions.ReportAppServer.DataDefModel.Fields, ByVal options As Integer)
            Dim i As Integer = mConnections.IndexOf(oldConnection)
            If i >= 0 Then mConnections(i) = newConnection Else mConnections.Add(newConnection)
        End Sub
    End Class

    Public Class DataDefController
        Public ReadOnly Property DataDefinition As New Global.CrystalDecisions.ReportAppServer.DataDefModel.DataDefinition
    End Class
End Namespace

Namespace Global.CrystalDecisions.ReportAppServer.DataDefModel
    Public Enum CrDBOptionsEnum
        crDBOptionDoNotVerifyDB = 4
    End Enum

    Public Enum CrFieldDisplayNameTypeEnum
        crFieldDisplayNameFormula = 2
    End Enum

    Public Enum CeLocale
        ceLocaleEnglishUS = 1033
    End Enum

    Public Class PropertyBag
        Private ReadOnly mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal key As String, ByVal value As Object)
            mValues(key) = value
        End Sub

        Public Sub Remove(ByVal key As String)
            mValues.Remove(key)
        End Sub

        Default Public Property Item(ByVal key As String) As Object
            Get
                If mValues.ContainsKey(key) Then Return mValues(key)
                Return Nothing
            End Get
            Set(ByVal value As Object)
                mValues(key) = value
            End Set
        End Property

        Public Property ObjectValue(ByVal key As String) As Object
            Get
                Return Item(key)
            End Get
            Set(ByVal value As Object)
                Item(key) = value
            End Set
        End Property

        Friend Sub CopyTo(ByVal target As PropertyBag)
            For Each kv In mValues
                target.mValues(kv.Key) = If(TypeOf kv.Value Is PropertyBag, CType(kv.Value, PropertyBag).Clone(), kv.Value)
            Next
        End Sub

        Friend Function Clone() As PropertyBag
            Dim b As New PropertyBag
            CopyTo(b)
            Return b
        End Function
    End Class

    Public Class ConnectionInfo
        Public Property Attributes As New PropertyBag
        Public Property UserName As String = ""
        Public Property Password As String = ""

        Public Sub CopyTo(ByVal target As ConnectionInfo, ByVal deep As Boolean)
            target.UserName = UserName
            target.Password = Password
            target.Attributes = If(deep, Attributes.Clone(), Attributes)
        End Sub
    End Class

    Public Class ConnectionInfos
        Inherits ObjectModel.Collection(Of ConnectionInfo)
    End Class

    Public Class Field
        Public Property Name As String = ""
    End Class

    Public Class Fields
        Inherits ObjectModel.Collection(Of Field)

        ' Index of the field with that name, or -1.
        Public Function Find(ByVal name As String, ByVal displayType As CrFieldDisplayNameTypeEnum, ByVal locale As CeLocale) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(Me(i).Name, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class Table
        Public Property [Alias] As String = ""
        Public ReadOnly Property DataFields As New Fields
    End Class

    Public Class Tables
        Inherits ObjectModel.Collection(Of Table)

        ' Index of the table with that alias, or -1.
        Public Function FindByAlias(ByVal name As String) As Integer
            For i As Integer = 0 To Count - 1
                If String.Equals(Me(i).Alias, name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New Tables
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New Fields
    End Class
End Namespace
