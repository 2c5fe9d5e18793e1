''' <summary>
''' One form that shows each job of the library: the badges are toggled together through
''' ConfigurarAtajosGlobal, and a click on "Toggle checked" sets another button's Checked.
''' </summary>
Module Example

    Sub Main()
        Dim form As New Form With {.Text = "JalnoRex example", .ClientSize = New Size(520, 140), .BackColor = Color.WhiteSmoke}
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .BackColor = Color.DarkSlateGray, .ForeColor = Color.White, .Padding = New Padding(10)}
        Dim badges As New CheckBox With {.Dock = DockStyle.Top, .Text = "Show shortcuts", .Checked = True}

        ' Starts checked with an F4 badge in the bottom-right corner, so the toggle button below
        ' has a visible state to flip and a second badge position to compare.
        Dim checkedButton As New RJButton With {.Text = "Checked", .Checked = True, .ShortcutText = "F4", .ShortcutLocation = RJButton.BadgeLocation.BottomRight}
        Dim toggle As New RJButton With {.Text = "Toggle checked", .ShortcutText = "F1"}
        ' Each click inverts the other button's Checked, so repeated clicks alternate its checked
        ' look on and off.
        AddHandler toggle.Click, Sub() checkedButton.Checked = Not checkedButton.Checked

        panel.Controls.AddRange({
            toggle,
            New RJButton With {.Text = "Border", .BorderSize = 2, .BorderColor = Color.Gold, .ShortcutText = "F2", .ShortcutLocation = RJButton.BadgeLocation.TopRight},
            New RJButton With {.Text = "Image", .ButtonImage = SystemIcons.Information.ToBitmap(), .ImageSizeCustom = New Size(24, 24), .ImageAlignCustom = ContentAlignment.MiddleRight, .ShortcutText = "F3", .ShortcutLocation = RJButton.BadgeLocation.BottomLeft},
            checkedButton,
            New RJButton With {.Text = "Disabled", .Enabled = False},
            New RJButton With {.Text = "Square", .BorderRadius = 0}})
        form.Controls.Add(panel)
        ' Added after the Fill panel so WinForms docks it first, which keeps the checkbox as a
        ' strip above the panel instead of hidden under it.
        form.Controls.Add(badges)

        AddHandler badges.CheckedChanged, Sub() ConfigurarAtajosGlobal(panel, badges.Checked)
        ' CheckedChanged fires only on a change, and the box already starts checked, so this call
        ' applies the initial badge state to every button once.
        ConfigurarAtajosGlobal(panel, badges.Checked)
        Application.Run(form)
    End Sub

End Module
