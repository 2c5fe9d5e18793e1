' Walks a control tree recursively and sets ShowShortcut on each RJButton at any depth, so one
' call shows or hides every shortcut badge under a container.
Imports JalnoRex.Buttons

Namespace UI
Public Module UiUtils

    Public Sub ConfigurarAtajosGlobal(ByVal contenedor As Control, ByVal mostrar As Boolean)
        If contenedor Is Nothing Then Return
        For Each ctrl As Control In contenedor.Controls
            If TypeOf ctrl Is RJButton Then
                DirectCast(ctrl, RJButton).ShowShortcut = mostrar
            End If
            If ctrl.HasChildren Then
                ConfigurarAtajosGlobal(ctrl, mostrar)
            End If
        Next
    End Sub

End Module
End Namespace
