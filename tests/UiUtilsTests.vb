''' <summary>
''' Checks that ConfigurarAtajosGlobal sets ShowShortcut on RJButtons nested inside a GroupBox and
''' Panel, starting from either the form or the panel, and that a Nothing root throws nothing.
''' </summary>
Public Class UiUtilsTests

    <Fact>
    Public Sub ConfigurarAtajosGlobalReachesNestedButtons()
        Dim top As New RJButton, nested As New RJButton
        Dim p = OnPanel(top)
        Dim group As New GroupBox
        Dim inner As New Panel
        p.Controls.Add(group)
        group.Controls.Add(inner)
        inner.Controls.Add(nested)
        ConfigurarAtajosGlobal(p.FindForm(), True)
        Assert.True(top.ShowShortcut AndAlso nested.ShowShortcut)
        ConfigurarAtajosGlobal(p, False)
        Assert.False(top.ShowShortcut OrElse nested.ShowShortcut)
        ConfigurarAtajosGlobal(Nothing, True)
    End Sub

End Class
