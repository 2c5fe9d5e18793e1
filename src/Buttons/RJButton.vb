' Draws a Windows Forms button by hand: a rounded or square fill, an optional inset border, an
' optional image placed beside, above, below or behind the text, the text, and an optional corner
' badge for a shortcut. Mouse handlers keep hover and left-press flags and invalidate, and OnPaint
' turns those flags plus Enabled and Checked into one background and one text color. Every
' property setter invalidates, so changes appear on the next paint. GetFigurePath builds the
' rounded outline for both UpdateRegion, which shapes the control's window area, and OnPaint;
' UpdateRegion reruns on resize, handle creation and radius changes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace Buttons
Public Class RJButton
    Inherits Button

    ''' <summary>
    ''' Width in pixels of the border pen; below 1 no border is drawn at all.
    ''' </summary>
    Private _borderSize As Integer = 0
    ''' <summary>
    ''' A radius of 2 or less turns off rounding: no Region is set and OnPaint fills a plain
    ''' rectangle. Resizing can lower this stored value to the control's height.
    ''' </summary>
    Private _borderRadius As Integer = 20
    Private _borderColor As Color = Color.PaleVioletRed

    Private _buttonImage As Image = Nothing
    Private _imageAlign As ContentAlignment = ContentAlignment.MiddleLeft
    ''' <summary>
    ''' Left as Size.Empty, the image is drawn at its own size; any other value scales the image
    ''' into that size.
    ''' </summary>
    Private _imageSizeCustom As Size = Size.Empty

    ' Estados internos
    Private isMouseOver As Boolean = False
    ''' <summary>
    ''' Set only by a left-button press and cleared on left release or when the pointer leaves, so
    ''' the pressed look shows only while the pointer is over the button.
    ''' </summary>
    Private isMouseDown As Boolean = False

    ' Colores por defecto
    Private _backgroundColor As Color = Color.MediumSlateBlue
    Private _backgroundColorHover As Color = Color.MediumPurple
    Private _backgroundColorPressed As Color = Color.Indigo
    ''' <summary>
    ''' Color.Empty in the three text colors means unset: OnPaint then falls back to TextColor and
    ''' finally to the control's ForeColor.
    ''' </summary>
    Private _textColor As Color = Color.Empty
    Private _textColorHover As Color = Color.Empty
    Private _textColorPressed As Color = Color.Empty
    ''' <summary>
    ''' Used whenever Enabled is False, ahead of every other state, including Checked.
    ''' </summary>
    Private _backgroundColorDisabled As Color = Color.LightGray
    Private _textColorDisabled As Color = Color.DarkGray
    Private _checked As Boolean = False

    ''' <summary>
    ''' Checked outranks hover and press, so a checked button keeps this color under the mouse.
    ''' </summary>
    Private _backgroundColorChecked As Color = Color.MediumSeaGreen
    ''' <summary>
    ''' If set to Color.Empty, OnPaint draws checked text in white.
    ''' </summary>
    Private _textColorChecked As Color = Color.White

    ''' <summary>
    ''' The badge is drawn only when ShowShortcut is True and this text is neither Nothing nor
    ''' empty.
    ''' </summary>
    Private _shortcutText As String = ""
    Private _showShortcut As Boolean = False
    Private _shortcutBackColor As Color = Color.FromArgb(0, 51, 153)
    Private _shortcutTextColor As Color = Color.White
    Private _shortcutFont As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
    Private _shortcutLocation As BadgeLocation = BadgeLocation.TopLeft

    ''' <summary>
    ''' Nothing in this class toggles it on click; it changes only through this setter, and OnPaint
    ''' uses it only to pick colors.
    ''' </summary>
    <Category("RJ Code Advance")>
    Public Property Checked As Boolean
        Get
            Return _checked
        End Get
        Set(value As Boolean)
            _checked = value
            Invalidate()
        End Set
    End Property

    <Category("RJ Code Advance")>
    Public Property BorderSize As Integer
        Get
            Return _borderSize
        End Get
        Set(ByVal value As Integer)
            _borderSize = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters this also rebuilds the Region, since the clipped shape depends on
    ''' the radius. The value is stored as given; GetFigurePath and the resize handler do the
    ''' clamping.
    ''' </summary>
    <Category("RJ Code Advance")>
    Public Property BorderRadius As Integer
        Get
            Return _borderRadius
        End Get
        Set(ByVal value As Integer)
            _borderRadius = value
            UpdateRegion()
            Invalidate()
        End Set
    End Property

    <Category("RJ Code Advance")>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value
            Invalidate()
        End Set
    End Property

    ' ---------- FONDO NORMAL ----------
    <Category("RJ Code Advance")>
    Public Property BackgroundColor As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Color)
            _backgroundColor = value
            Invalidate()
        End Set
    End Property

    ' ---------- FONDO HOVER ----------
    <Category("RJ Code Advance")>
    Public Property BackgroundColorHover As Color
        Get
            Return _backgroundColorHover
        End Get
        Set(ByVal value As Color)
            _backgroundColorHover = value
            Invalidate()
        End Set
    End Property

    ' ---------- FONDO PRESSED ----------
    <Category("RJ Code Advance")>
    Public Property BackgroundColorPressed As Color
        Get
            Return _backgroundColorPressed
        End Get
        Set(ByVal value As Color)
            _backgroundColorPressed = value
            Invalidate()
        End Set
    End Property

    <Category("RJ Code Advance")>
    Public Property BackgroundColorChecked As Color
        Get
            Return _backgroundColorChecked
        End Get
        Set(value As Color)
            _backgroundColorChecked = value
            Invalidate()
        End Set
    End Property

    ' ---------- TEXTO NORMAL ----------
    <Category("RJ Code Advance")>
    Public Property TextColor As Color
        Get
            Return _textColor
        End Get
        Set(ByVal value As Color)
            _textColor = value
            Invalidate()
        End Set
    End Property

    ' ---------- TEXTO HOVER ----------
    <Category("RJ Code Advance")>
    Public Property TextColorHover As Color
        Get
            Return _textColorHover
        End Get
        Set(ByVal value As Color)
            _textColorHover = value
            Invalidate()
        End Set
    End Property

    ' ---------- TEXTO PRESSED ----------
    <Category("RJ Code Advance")>
    Public Property TextColorPressed As Color
        Get
            Return _textColorPressed
        End Get
        Set(ByVal value As Color)
            _textColorPressed = value
            Invalidate()
        End Set
    End Property

    <Category("RJ Code Advance")>
    Public Property TextColorChecked As Color
        Get
            Return _textColorChecked
        End Get
        Set(value As Color)
            _textColorChecked = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' With Nothing here, the image layout is skipped and the text is centered across the whole
    ''' button.
    ''' </summary>
    <Category("RJ Code Advance")>
    Public Property ButtonImage As Image
        Get
            Return _buttonImage
        End Get
        Set(value As Image)
            _buttonImage = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Only TopCenter, BottomCenter, MiddleLeft and MiddleRight get their own layout; any other
    ''' value centers the image under full-size text.
    ''' </summary>
    <Category("RJ Code Advance")>
    Public Property ImageAlignCustom As ContentAlignment
        Get
            Return _imageAlign
        End Get
        Set(value As ContentAlignment)
            _imageAlign = value
            Invalidate()
        End Set
    End Property

    <Category("RJ Code Advance")>
    Public Property ImageSizeCustom As Size
        Get
            Return _imageSizeCustom
        End Get
        Set(value As Size)
            _imageSizeCustom = value
            Invalidate()
        End Set
    End Property

    ' ---------------------------------------------------------- BackgroundColorDisabled
    <Category("RJ Code Advance")>
    Public Property BackgroundColorDisabled As Color
        Get
            Return _backgroundColorDisabled
        End Get
        Set(ByVal value As Color)
            _backgroundColorDisabled = value
            Invalidate()
        End Set
    End Property

    ' ---------------------------------------------------------- TextColorDisabled
    <Category("RJ Code Advance")>
    Public Property TextColorDisabled As Color
        Get
            Return _textColorDisabled
        End Get
        Set(ByVal value As Color)
            _textColorDisabled = value
            Invalidate()
        End Set
    End Property

    <Category("RJ Code Advance")>
    Public Property ShortcutText As String
        Get
            Return _shortcutText
        End Get
        Set(value As String)
            _shortcutText = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' UiUtils.ConfigurarAtajosGlobal sets this on every button inside a container at once.
    ''' </summary>
    <Category("RJ Code Advance")>
    Public Property ShowShortcut As Boolean
        Get
            Return _showShortcut
        End Get
        Set(value As Boolean)
            _showShortcut = value
            Invalidate()
        End Set
    End Property
    <Category("RJ Code Advance")>
    Public Property ShortcutBackColor As Color
        Get
            Return _shortcutBackColor
        End Get
        Set(value As Color)
            _shortcutBackColor = value
            Invalidate()
        End Set
    End Property
    <Category("RJ Code Advance")>
    Public Property ShortcutTextColor As Color
        Get
            Return _shortcutTextColor
        End Get
        Set(value As Color)
            _shortcutTextColor = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Used both to measure and to draw the badge text, so a larger font grows the badge.
    ''' </summary>
    <Category("RJ Code Advance")>
    Public Property ShortcutFont As Font
        Get
            Return _shortcutFont
        End Get
        Set(value As Font)
            _shortcutFont = value
            Invalidate()
        End Set
    End Property
    <Category("RJ Code Advance")>
    Public Property ShortcutLocation As BadgeLocation
        Get
            Return _shortcutLocation
        End Get
        Set(value As BadgeLocation)
            _shortcutLocation = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' UserPaint with double buffering hands all drawing to OnPaint; the flat style with zero
    ''' border and transparent hover and pressed colors keeps the base button from drawing its own
    ''' state feedback.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
             ControlStyles.OptimizedDoubleBuffer Or
             ControlStyles.SupportsTransparentBackColor Or
             ControlStyles.UserPaint, True)

        DoubleBuffered = True
        FlatStyle = FlatStyle.Flat
        FlatAppearance.BorderSize = 0
        FlatAppearance.MouseDownBackColor = Color.Transparent
        FlatAppearance.MouseOverBackColor = Color.Transparent

        Size = New Size(150, 40)
        BackColor = Color.Transparent
        Cursor = Cursors.Hand

        ' State changes arrive through these handlers; each one only updates flags or the Region
        ' and leaves the drawing to OnPaint.
        AddHandler Me.Resize, AddressOf Button_Resize
        AddHandler Me.MouseEnter, AddressOf RJButton_MouseEnter
        AddHandler Me.MouseLeave, AddressOf RJButton_MouseLeave
        AddHandler Me.MouseDown, AddressOf RJButton_MouseDown
        AddHandler Me.MouseUp, AddressOf RJButton_MouseUp
    End Sub

    ''' <summary>
    ''' Clips the control to the rounded outline of its full client size, so the area outside the
    ''' curved corners is not part of the control's window. Radii of 2 or less remove the clip.
    ''' Example: a 150x40 button with radius 20 becomes a pill, because the 40-pixel diameter equals
    ''' the height.
    ''' </summary>
    Private Sub UpdateRegion()
        If _borderRadius > 2 Then
            Using path = GetFigurePath(New RectangleF(0, 0, Width, Height), _borderRadius)
                Region = New Region(path)
            End Using
        Else
            Region = Nothing
        End If
    End Sub

    Private Sub Button_Resize(sender As Object, e As EventArgs)
        ' The clamp is written into the field, so BorderRadius reads back the smaller value
        ' afterwards: a radius of 50 on a 40-high button is stored as 40.
        If _borderRadius > Height Then _borderRadius = Height
        UpdateRegion()
    End Sub

    Private Sub RJButton_MouseEnter(sender As Object, e As EventArgs)
        isMouseOver = True
        Invalidate()
    End Sub

    Private Sub RJButton_MouseLeave(sender As Object, e As EventArgs)
        isMouseOver = False
        ' Leaving also clears the pressed flag, so re-entering with the button still held shows
        ' hover, not pressed.
        isMouseDown = False
        Invalidate()
    End Sub

    Private Sub RJButton_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            isMouseDown = True
            Invalidate()
        End If
    End Sub

    Private Sub RJButton_MouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            isMouseDown = False
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Builds a closed outline of four quarter-circle arcs, one per corner. The diameter is twice
    ''' the radius but no larger than the rectangle's width or height: on 150x40 with radius 30,
    ''' diameter 60 is cut to 40, giving fully round ends. The caller disposes the returned path.
    ''' </summary>
    Private Function GetFigurePath(rect As RectangleF, radius As Single) As GraphicsPath
        Dim path As New GraphicsPath()
        Dim diameter As Single = radius * 2

        If diameter > rect.Width Then diameter = rect.Width
        If diameter > rect.Height Then diameter = rect.Height

        ' A radius of zero or less gives square corners, as arcs of no size are not valid.
        If diameter <= 0 Then
            path.AddRectangle(rect)
            Return path
        End If

        path.StartFigure()
        ' Angles are in degrees measured clockwise from the positive x-axis, so 180 to 270 is the
        ' top-left corner and each following arc starts where the previous one ended.
        path.AddArc(rect.X, rect.Y, diameter, diameter, 180, 90)
        path.AddArc(rect.Right - diameter, rect.Y, diameter, diameter, 270, 90)
        path.AddArc(rect.Right - diameter, rect.Bottom - diameter, diameter, diameter, 0, 90)
        path.AddArc(rect.X, rect.Bottom - diameter, diameter, diameter, 90, 90)
        path.CloseFigure()

        Return path
    End Function

    ''' <summary>
    ''' Paints in fixed layers (fill, border, image, text, badge), so each layer covers the ones
    ''' before it. The base call runs first and everything here draws over it.
    ''' </summary>
    Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)

        Dim g As Graphics = pevent.Graphics
        Dim rectSurface As Rectangle = ClientRectangle
        ' Only the rounded border path uses this inner rectangle; the square border is drawn on
        ' the outer edge.
        Dim rectBorder As Rectangle = Rectangle.Inflate(rectSurface, -_borderSize, -_borderSize)

        g.SmoothingMode = SmoothingMode.AntiAlias
        g.InterpolationMode = InterpolationMode.HighQualityBicubic
        g.PixelOffsetMode = PixelOffsetMode.HighQuality
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit

        ' --- Detección de estado con prioridad visual ---
        Dim bgColor As Color
        Dim txtColor As Color

        ' Priority is disabled, checked, pressed, hover, normal. Example: a checked button held
        ' down still shows the checked colors.
        If Not Enabled Then
            bgColor = _backgroundColorDisabled
            txtColor = _textColorDisabled
        ElseIf _checked Then
            bgColor = _backgroundColorChecked
            txtColor = If(_textColorChecked <> Color.Empty, _textColorChecked, Color.White)
        ElseIf isMouseDown Then
            bgColor = _backgroundColorPressed
            ' Example: with only TextColor set, pressed text uses TextColor; with no text color
            ' set, it uses ForeColor.
            txtColor = If(_textColorPressed <> Color.Empty, _textColorPressed, If(_textColor <> Color.Empty, _textColor, ForeColor))
        ElseIf isMouseOver Then
            bgColor = _backgroundColorHover
            txtColor = If(_textColorHover <> Color.Empty, _textColorHover, If(_textColor <> Color.Empty, _textColor, ForeColor))
        Else
            bgColor = _backgroundColor
            txtColor = If(_textColor <> Color.Empty, _textColor, ForeColor)
        End If

        ' --- Fondo ---
        If _borderRadius > 2 Then
            ' Same threshold as UpdateRegion, so the filled shape matches the clipped shape.
            Using path As GraphicsPath = GetFigurePath(rectSurface, _borderRadius)
                Using pathBrush As New SolidBrush(bgColor)
                    g.FillPath(pathBrush, path)
                End Using

                If _borderSize >= 1 Then
                    ' The border path uses the rectangle shrunk by BorderSize and a radius reduced
                    ' by the same amount, so it follows the fill's curve. With size 2 and radius
                    ' 20, it is 146x36 at (2,2) with radius 18. A size that reaches the radius
                    ' gives the border square corners.
                    Using pathBorder As GraphicsPath = GetFigurePath(rectBorder, _borderRadius - _borderSize)
                        ' A disabled button's border is silver whatever BorderColor holds.
                        Dim penColor As Color = If(Enabled, _borderColor, Color.Silver)
                        Using pen As New Pen(penColor, _borderSize)
                            ' Inset alignment puts the whole stroke inside the path rather than
                            ' centered on it.
                            pen.Alignment = PenAlignment.Inset
                            g.DrawPath(pen, pathBorder)
                        End Using
                    End Using
                End If
            End Using
        Else
            Using brush As New SolidBrush(bgColor)
                g.FillRectangle(brush, rectSurface)
            End Using

            If _borderSize >= 1 Then
                Dim borderColor As Color = If(Enabled, _borderColor, Color.Silver)
                Using pen As New Pen(borderColor, _borderSize)
                    pen.Alignment = PenAlignment.Inset
                    ' The square border uses the outer client edge minus one pixel, not
                    ' rectBorder; Inset keeps a wider pen inside that rectangle.
                    g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
        End If

        ' --- Imagen ---
        Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
        ' Stays Size.Empty when there is no image, and the layout block below is then skipped.
        Dim imageSize As Size = If(_buttonImage IsNot Nothing, If(_imageSizeCustom = Size.Empty, _buttonImage.Size, _imageSizeCustom), Size.Empty)
        ' Gap in pixels between the edge, the image and the text.
        Dim padding As Integer = 5
        Dim rectText As Rectangle = rectSurface

        If _buttonImage IsNot Nothing Then
            Dim rectImg As Rectangle

            Select Case _imageAlign
                Case ContentAlignment.TopCenter
                    ' Example: on a 150x60 button a 24x24 image lands at (63,5), and the text
                    ' fills the band from y 34 down, 26 pixels high.
                    rectImg = New Rectangle((rectSurface.Width - imageSize.Width) \ 2, padding, imageSize.Width, imageSize.Height)
                    rectText = New Rectangle(rectSurface.X, rectImg.Bottom + padding, rectSurface.Width, rectSurface.Height - rectImg.Height - 2 * padding)

                Case ContentAlignment.BottomCenter
                    rectImg = New Rectangle((rectSurface.Width - imageSize.Width) \ 2, rectSurface.Bottom - imageSize.Height - padding, imageSize.Width, imageSize.Height)
                    rectText = New Rectangle(rectSurface.X, rectSurface.Y + padding, rectSurface.Width, rectSurface.Height - imageSize.Height - 2 * padding)

                Case ContentAlignment.MiddleLeft
                    ' Example: on 150x40 a 24x24 image lands at (5,8) and the text starts at x 34,
                    ' 111 wide; the width subtracts three gaps, leaving 5 pixels on the right.
                    rectImg = New Rectangle(rectSurface.X + padding, (rectSurface.Height - imageSize.Height) \ 2, imageSize.Width, imageSize.Height)
                    rectText = New Rectangle(rectImg.Right + padding, rectSurface.Y, rectSurface.Width - rectImg.Width - 3 * padding, rectSurface.Height)

                Case ContentAlignment.MiddleRight
                    rectImg = New Rectangle(rectSurface.Right - imageSize.Width - padding, (rectSurface.Height - imageSize.Height) \ 2, imageSize.Width, imageSize.Height)
                    ' Text starts one gap from the left and ends before the image: for the same
                    ' example it spans x 5 to 116, five pixels short of the image at 121.
                    rectText = New Rectangle(rectSurface.X + padding, rectSurface.Y, rectSurface.Width - imageSize.Width - 3 * padding, rectSurface.Height)

                ' Any other alignment centers the image and leaves rectText as the whole surface,
                ' so the text is drawn centered on top of the image.
                Case Else
                    ' Centro (por defecto)
                    rectImg = New Rectangle((rectSurface.Width - imageSize.Width) \ 2, (rectSurface.Height - imageSize.Height) \ 2, imageSize.Width, imageSize.Height)

            End Select

            ' --- Dibujar imagen ---
            If Enabled Then
                g.DrawImage(_buttonImage, rectImg)
            Else
                Using ia As New ImageAttributes()
                    ' Each output red, green and blue is the same weighted sum of the source
                    ' channels, which gives gray, and alpha is halved, so a disabled image draws
                    ' faded and colorless.
                    Dim cm As New ColorMatrix(New Single()() {
                New Single() {0.3F, 0.3F, 0.3F, 0, 0},
                New Single() {0.59F, 0.59F, 0.59F, 0, 0},
                New Single() {0.11F, 0.11F, 0.11F, 0, 0},
                New Single() {0, 0, 0, 0.5F, 0},
                New Single() {0, 0, 0, 0, 1}
            })
                    ia.SetColorMatrix(cm)
                    ' This overload maps the whole source image into rectImg while applying the
                    ' matrix; the enabled branch scales into rectImg the same way without it.
                    g.DrawImage(_buttonImage, rectImg, 0, 0, _buttonImage.Width, _buttonImage.Height, GraphicsUnit.Pixel, ia)
                End Using
            End If
        End If

        ' --- Texto ---
        Using textBrush As New SolidBrush(txtColor)
            ' The centered format centers the text within whatever area the image layout left.
            g.DrawString(Text, Font, textBrush, rectText, sf)
        End Using
        ' Disposed by hand because it was created outside a Using block.
        sf.Dispose()

        ' --- Badge de atajo ---
        If _showShortcut AndAlso Not String.IsNullOrEmpty(_shortcutText) Then
            Dim textSize As Size = TextRenderer.MeasureText(_shortcutText, _shortcutFont)
            ' The badge is the measured text plus 4 pixels of width and no extra height.
            Dim badgeSize As New Size(textSize.Width + 4, textSize.Height)
            ' Badges sit further in on strongly rounded buttons: 8 pixels from the side when the
            ' radius exceeds 15, otherwise 3.
            Dim offsetText As Integer = If(_borderRadius > 15, 8, 3)

            ' Ajuste vertical
            Dim paddingVertical As Integer = 2

            ' Coordenadas según ubicación
            Dim x As Integer, y As Integer

            ' Example: 150x40, radius 20, a 30x13 badge: TopRight lands at (112,2), BottomRight at
            ' (112,23). A value outside the enum leaves x and y at 0.
            Select Case _shortcutLocation
                Case BadgeLocation.TopLeft
                    x = offsetText
                    y = paddingVertical

                Case BadgeLocation.TopRight
                    x = Me.Width - badgeSize.Width - offsetText

                    y = paddingVertical

                Case BadgeLocation.BottomLeft
                    x = offsetText
                    y = Me.Height - badgeSize.Height - 2 * paddingVertical ' margen inferior

                Case BadgeLocation.BottomRight
                    x = Me.Width - badgeSize.Width - offsetText
                    y = Me.Height - badgeSize.Height - 2 * paddingVertical ' margen inferior
            End Select

            ' Rectángulo final del badge
            Dim rectShortcut As New Rectangle(x, y, badgeSize.Width, badgeSize.Height)

            ' Fondo del badge (sin borde, ortogonal)
            Using badgeBrush As New SolidBrush(_shortcutBackColor)
                ' Drawn as a plain rectangle whatever BorderRadius is.
                g.FillRectangle(badgeBrush, rectShortcut)
            End Using

            ' Texto centrado
            Using shortcutBrush As New SolidBrush(_shortcutTextColor)
                Using sfShortcut As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(_shortcutText, _shortcutFont, shortcutBrush, rectShortcut, sfShortcut)
                End Using
            End Using
        End If

    End Sub

    ''' <summary>
    ''' The handle exists here, so the first Region is built from the control's real size.
    ''' Subscribing to the parent's BackColorChanged lets a transparent button repaint when that
    ''' color changes; this is skipped in the designer.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)

        If Not DesignMode AndAlso Parent IsNot Nothing Then
            AddHandler Parent.BackColorChanged, AddressOf Container_BackColorChanged
        End If

        UpdateRegion()
    End Sub

    Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
        If Not DesignMode AndAlso Parent IsNot Nothing Then
            ' Removes the handler added in OnHandleCreated before the handle goes, so the parent
            ' stops calling into this control.
            RemoveHandler Parent.BackColorChanged, AddressOf Container_BackColorChanged
        End If
        MyBase.OnHandleDestroyed(e)
    End Sub

    Private Sub Container_BackColorChanged(sender As Object, e As EventArgs)
        Invalidate() ' para redibujar el fondo correcto
    End Sub

    Protected Overrides Sub OnPaintBackground(pevent As PaintEventArgs)
        MyBase.OnPaintBackground(pevent)

        ' A transparent button paints its parent's background onto its own surface, so areas the
        ' fill leaves uncovered show the parent behind it.
        If BackColor = Color.Transparent AndAlso Parent IsNot Nothing Then
            InvokePaintBackground(Parent, pevent)
        End If
    End Sub

    ''' <summary>
    ''' Selects the corner where OnPaint places the shortcut badge.
    ''' </summary>
    Public Enum BadgeLocation
        TopLeft = 0
        TopRight = 1
        BottomLeft = 2
        BottomRight = 3
    End Enum

End Class
End Namespace
