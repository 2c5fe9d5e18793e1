''' <summary>
''' Holds an RJButton on a panel of a form, as a program does, renders it and raises the events
''' it listens to.
''' </summary>
Friend Module Host

    Function OnPanel(b As RJButton) As Panel
        Dim f As New Form
        Dim p As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.Yellow}
        f.Controls.Add(p)
        p.Controls.Add(b)
        f.Show()
        Return p
    End Function

    Function Render(b As RJButton) As Bitmap
        Dim bmp As New Bitmap(b.Width, b.Height)
        b.DrawToBitmap(bmp, New Rectangle(0, 0, b.Width, b.Height))
        Return bmp
    End Function

    Sub Raise(c As Control, name As String, e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    Function Mouse(button As MouseButtons) As MouseEventArgs
        Return New MouseEventArgs(button, 1, 75, 20, 0)
    End Function

    ''' <summary>The smallest rectangle holding every pixel of the colour; Empty where none is.</summary>
    Function Box(bmp As Bitmap, c As Color) As Rectangle
        Dim l = Integer.MaxValue, t = Integer.MaxValue, r = -1, btm = -1
        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                If bmp.GetPixel(x, y).ToArgb() = c.ToArgb() Then
                    l = Math.Min(l, x) : t = Math.Min(t, y) : r = Math.Max(r, x) : btm = Math.Max(btm, y)
                End If
            Next
        Next
        Return If(r < 0, Rectangle.Empty, Rectangle.FromLTRB(l, t, r + 1, btm + 1))
    End Function

    Sub AssertPixel(expected As Color, bmp As Bitmap, x As Integer, y As Integer)
        Assert.Equal(expected.ToArgb(), bmp.GetPixel(x, y).ToArgb())
    End Sub

    Function Has(bmp As Bitmap, c As Color) As Boolean
        Return Not Box(bmp, c).IsEmpty
    End Function

    Function BigText() As Font
        Return New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)
    End Function

End Module
