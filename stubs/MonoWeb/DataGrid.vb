' Works around a fault of Mono's System.Web DataGrid (Mono 6.8): SaveViewState keeps the grid's own style
' (CssClass, set by gp_SetCSSGrid) in slot 9 of its state, where LoadViewState expects the auto-generated
' columns, so the next postback throws InvalidCastException. This grid keeps that style apart and restores
' it itself. web.config maps every asp:DataGrid to it.
Namespace Global.WebSuite.MonoWeb
    Public Class DataGrid
        Inherits System.Web.UI.WebControls.DataGrid

        Protected Overrides Function SaveViewState() As Object
            Dim state As Object() = TryCast(MyBase.SaveViewState(), Object())
            If state Is Nothing OrElse state.Length < 10 Then Return state
            Dim style As Object = state(9)
            state(9) = Nothing
            Return New Pair(state, style)
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim p As Pair = TryCast(savedState, Pair)
            If p Is Nothing Then
                MyBase.LoadViewState(savedState)
                Return
            End If
            MyBase.LoadViewState(p.First)
            If p.Second IsNot Nothing Then CType(ControlStyle, IStateManager).LoadViewState(p.Second)
        End Sub
    End Class
End Namespace
