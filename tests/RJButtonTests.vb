''' <summary>
''' Checks RJButton by placing each instance on a yellow panel of a shown form, rendering it with
''' DrawToBitmap and then sampling single pixels or the bounding box of one colour. Mouse state is
''' driven by invoking Control's protected On* handlers through reflection, in the order a real
''' pointer would produce them: enter, down, up, leave. The yellow parent shows through wherever the
''' rounded outline clips the control, so corner pixels reveal the clipping. The expected colours
''' are the defaults and fallbacks that RJButton must keep for these tests to pass.
''' </summary>
Public Class RJButtonTests

    ' A point of the fill that text, image and badge leave free on a 150x40 button.
    Private Shared ReadOnly Fill As New Point(20, 20)

    ''' <summary>
    ''' The large bold font gives the text enough pixels for Has and Box to find its colour, and
    ''' OnPanel supplies a parent whose colour fills the clipped corners.
    ''' </summary>
    Private Shared Function Button(Optional text As String = "MMM") As RJButton
        Dim b As New RJButton With {.Text = text, .Font = BigText()}
        OnPanel(b)
        Return b
    End Function

    ''' <summary>
    ''' A solid colour fills the whole image, so the bounding box of red is exactly where the image
    ''' was drawn.
    ''' </summary>
    Private Shared Function RedSquare() As Bitmap
        Dim img As New Bitmap(16, 16)
        Using g = Graphics.FromImage(img)
            g.Clear(Color.Red)
        End Using
        Return img
    End Function

    <Fact>
    Public Sub RoundedButtonTakesTheColoursOfMouseState()
        Dim b = Button()
        b.TextColor = Color.Red
        b.TextColorHover = Color.Lime
        b.TextColorPressed = Color.Blue
        Dim bmp = Render(b)
        AssertPixel(Color.MediumSlateBlue, bmp, Fill.X, Fill.Y)
        ' The default radius clips the corner, so the panel's yellow shows at the origin.
        AssertPixel(Color.Yellow, bmp, 0, 0)
        Assert.True(Has(bmp, Color.Red))

        Raise(b, "OnMouseEnter", EventArgs.Empty)
        bmp = Render(b)
        AssertPixel(Color.MediumPurple, bmp, Fill.X, Fill.Y)
        Assert.True(Has(bmp, Color.Lime))

        Raise(b, "OnMouseDown", Mouse(MouseButtons.Left))
        bmp = Render(b)
        AssertPixel(Color.Indigo, bmp, Fill.X, Fill.Y)
        Assert.True(Has(bmp, Color.Blue))

        ' Releasing the button while still inside returns to the hover colour, not the normal one.
        Raise(b, "OnMouseUp", Mouse(MouseButtons.Left))
        AssertPixel(Color.MediumPurple, Render(b), Fill.X, Fill.Y)
        Raise(b, "OnMouseLeave", EventArgs.Empty)
        AssertPixel(Color.MediumSlateBlue, Render(b), Fill.X, Fill.Y)
    End Sub

    <Fact>
    Public Sub DisabledThenCheckedThenPressedThenHover()
        Dim b = Button()
        Raise(b, "OnMouseEnter", EventArgs.Empty)
        ' A right-button press does not count as pressed, so the fill keeps the hover colour.
        Raise(b, "OnMouseDown", Mouse(MouseButtons.Right))
        AssertPixel(Color.MediumPurple, Render(b), Fill.X, Fill.Y)
        Raise(b, "OnMouseDown", Mouse(MouseButtons.Left))
        ' Checked takes priority over pressed, and disabled over both, as the test name orders
        ' them.
        b.Checked = True
        AssertPixel(Color.MediumSeaGreen, Render(b), Fill.X, Fill.Y)

        b.Enabled = False
        Dim bmp = Render(b)
        AssertPixel(Color.LightGray, bmp, Fill.X, Fill.Y)
        Assert.True(Has(bmp, Color.DarkGray))

        ' Leaving with the button still held clears the pressed look.
        b.Enabled = True
        b.Checked = False
        ' The button is never released, yet leaving and re-entering shows hover rather than
        ' pressed.
        Raise(b, "OnMouseLeave", EventArgs.Empty)
        Raise(b, "OnMouseEnter", EventArgs.Empty)
        AssertPixel(Color.MediumPurple, Render(b), Fill.X, Fill.Y)
    End Sub

    <Fact>
    Public Sub TextFallsBackToTextColourThenForeColourAndCheckedToWhite()
        Dim b = Button()
        b.ForeColor = Color.Red
        ' An empty TextColor falls back to ForeColor. With no hover or pressed text colours set,
        ' every state is expected to use the same colour.
        For Each colour In {Color.Empty, Color.Lime}
            b.TextColor = colour
            Dim expected = If(colour.IsEmpty, Color.Red, colour)
            Raise(b, "OnMouseLeave", EventArgs.Empty)
            Assert.True(Has(Render(b), expected))
            Raise(b, "OnMouseEnter", EventArgs.Empty)
            Assert.True(Has(Render(b), expected))
            Raise(b, "OnMouseDown", Mouse(MouseButtons.Left))
            Assert.True(Has(Render(b), expected))
        Next
        b.TextColorChecked = Color.Empty
        b.Checked = True
        ' A checked button with an empty checked text colour falls back to white.
        Assert.True(Has(Render(b), Color.White))
    End Sub

    <Fact>
    Public Sub BorderIsDrawnInsideTheOutline()
        Dim b = Button("")
        b.BorderColor = Color.Red
        ' With the default size of zero, no border is drawn even when a colour is set.
        Assert.False(Has(Render(b), Color.Red))
        b.BorderSize = 3
        Dim bmp = Render(b)
        ' A 3 px border is red at y=3 but fill at y=0, so it sits inside the outline rather than
        ' on its edge.
        AssertPixel(Color.Red, bmp, 75, 3)
        AssertPixel(Color.MediumSlateBlue, bmp, 75, 0)
        AssertPixel(Color.Yellow, bmp, 1, 1)
        AssertPixel(Color.MediumSlateBlue, bmp, 75, 20)
        b.Enabled = False
        AssertPixel(Color.Silver, Render(b), 75, 3)
        b.Enabled = True

        b.BorderRadius = 2
        bmp = Render(b)
        ' At radius 2 the corners are square, so the border reaches (1,1) and (148,38), while
        ' (4,4) lies just past its 3 px width.
        AssertPixel(Color.Red, bmp, 1, 1)
        AssertPixel(Color.Red, bmp, 148, 38)
        AssertPixel(Color.MediumSlateBlue, bmp, 4, 4)

        b.Enabled = False
        AssertPixel(Color.Silver, Render(b), 1, 1)
        b.Enabled = True

        b.BorderRadius = 4
        b.BorderSize = 4
        AssertPixel(Color.Red, Render(b), 75, 4)
    End Sub

    <Fact>
    Public Sub RadiusAboveTwoClipsTheControl()
        Dim b = Button()
        ' The default radius cuts off (1,1) but not the top middle. Radius 2 removes the Region
        ' entirely, and 3 restores it.
        Assert.False(b.Region.IsVisible(1, 1))
        Assert.True(b.Region.IsVisible(75, 1))
        b.BorderRadius = 2
        Assert.Null(b.Region)
        b.BorderRadius = 3
        Assert.NotNull(b.Region)
    End Sub

    <Fact>
    Public Sub ShrinkingBelowTheRadiusLowersIt()
        Dim b = Button()
        ' Shrinking the height to 10 lowers the radius to 10. Growing back does not restore the
        ' old radius, so (3,8) stays inside the smaller corner.
        b.Height = 10
        Assert.Equal(10, b.BorderRadius)
        b.Height = 40
        Assert.Equal(10, b.BorderRadius)
        Assert.True(b.Region.IsVisible(3, 8))
    End Sub

    <Fact>
    Public Sub ImageIsDrawnBesideTheTextAndGreyedWhenDisabled()
        Dim b = Button()
        b.TextColor = Color.Lime
        b.ButtonImage = RedSquare()
        Dim bmp = Render(b)
        ' The image sits 5 px from the left and is centred vertically: (40-16)/2 = 12. The text
        ' starts right of 5+16+5 = 26.
        Assert.Equal(New Rectangle(5, 12, 16, 16), Box(bmp, Color.Red))
        Assert.True(Box(bmp, Color.Lime).Left > 26)

        b.ImageSizeCustom = New Size(24, 24)
        ' Scaled to 24x24, the image is centred as (40-24)/2 = 8. Its pure-red box is one pixel
        ' smaller on each side, at (6,9,22,22).
        Assert.Equal(New Rectangle(5, 8, 24, 24), Rectangle.Inflate(Box(Render(b), Color.Red), 1, 1))

        b.Enabled = False
        Dim p = Render(b).GetPixel(10, 20)
        ' A disabled image is drawn grey: equal channels within the range 120 to 170.
        Assert.Equal(p.R, p.G)
        Assert.Equal(p.G, p.B)
        Assert.InRange(CInt(p.R), 120, 170)
    End Sub

    <Theory>
    <InlineData(ContentAlignment.MiddleRight, 129, 32, 65, 40)>
    <InlineData(ContentAlignment.TopCenter, 67, 5, 75, 53)>
    <InlineData(ContentAlignment.BottomCenter, 67, 59, 75, 32)>
    <InlineData(ContentAlignment.TopLeft, 67, 32, 75, 40)>
    Public Sub ImageAlignmentPlacesImageAndText(align As ContentAlignment, x As Integer, y As Integer, textX As Integer, textY As Integer)
        Dim b = Button("MM")
        ' The button is 150x80. MiddleRight gives x = 150-16-5 = 129 and y = (80-16)/2 = 32.
        ' TopCenter gives x = (150-16)/2 = 67, and BottomCenter gives y = 80-16-5 = 59.
        b.Height = 80
        b.TextColor = Color.Lime
        b.ButtonImage = RedSquare()
        b.ImageAlignCustom = align
        Dim bmp = Render(b)
        Dim image = New Rectangle(x, y, 16, 16)
        ' This passes only when the red box lies inside the expected rectangle. An empty box would
        ' pull the union out to the origin.
        Assert.Equal(image, Rectangle.Union(image, Box(bmp, Color.Red)))
        ' The text is centred in what the image leaves free.
        Dim text = Box(bmp, Color.Lime)
        Assert.InRange(text.Left + text.Width \ 2, textX - 2, textX + 2)
        Assert.InRange(text.Top + text.Height \ 2, textY - 2, textY + 2)
    End Sub

    <Fact>
    Public Sub BadgeShowsOnlyWithTextAndFlag()
        Dim b = Button("")
        Dim badge = Color.FromArgb(0, 51, 153)
        b.ShowShortcut = True
        ' No badge is drawn while ShortcutText is empty, even with ShowShortcut on.
        Assert.False(Has(Render(b), badge))
        b.ShortcutText = "F1"
        b.ShortcutTextColor = Color.Red
        b.ShortcutFont = BigText()
        Dim bmp = Render(b)
        Assert.Equal(New Point(8, 2), Box(bmp, badge).Location)
        Assert.True(Box(bmp, badge).Contains(Box(bmp, Color.Red)))
        b.ShowShortcut = False
        Assert.False(Has(Render(b), badge))
    End Sub

    <Theory>
    <InlineData(RJButton.BadgeLocation.TopRight, 20, 142, 2)>
    <InlineData(RJButton.BadgeLocation.BottomLeft, 20, 8, 36)>
    <InlineData(RJButton.BadgeLocation.BottomRight, 15, 147, 36)>
    Public Sub BadgeSitsInItsCorner(corner As RJButton.BadgeLocation, radius As Integer, x As Integer, y As Integer)
        Dim b = Button("")
        ' The inset follows the radius: radius 20 puts the badge's right edge at 142, 8 px in, and
        ' radius 15 puts it at 147, 3 px in.
        b.BorderRadius = radius
        b.ShowShortcut = True
        b.ShortcutText = "F1"
        b.ShortcutLocation = corner
        ' The badge is found by its background colour. Corners on the far side compare the
        ' exclusive Right or Bottom edge.
        Dim badge = Box(Render(b), b.ShortcutBackColor)
        Assert.Equal(x, If(x > 75, badge.Right, badge.Left))
        Assert.Equal(y, If(y > 20, badge.Bottom, badge.Top))
    End Sub

    <Fact>
    Public Sub CornersShowTheParentAndFollowItsColour()
        Dim b = Button("")
        Dim p = b.Parent
        AssertPixel(Color.Yellow, Render(b), 0, 0)
        Dim repainted = False
        AddHandler b.Invalidated, Sub() repainted = True
        p.BackColor = Color.Lime
        ' Changing the parent's colour must invalidate the button, or its corners would keep
        ' showing the old colour.
        Assert.True(repainted)
        AssertPixel(Color.Lime, Render(b), 0, 0)
    End Sub

End Class
