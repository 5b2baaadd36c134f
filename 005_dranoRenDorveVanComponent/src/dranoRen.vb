' Repaints a toolbar's buttons in a flat style: each visible button gets a base background, then
' style-specific separators, hot and toggled highlights, drop-down arrows, text and images. Clicks
' and drop-downs feed the painting through the remembered drop-down button, which OnButtonDropDown
' sets and OnPaint frames once and then clears. The constructor fixes a flat look with no divider,
' and the shadowed read-only properties keep those settings from being assigned through this type.
Imports System.ComponentModel

Imports System.Drawing.Drawing2D

Public Class dranoRen

    Public Sub New()
        MyBase.New()

        ' Asks for double-buffered user painting, so the overridden OnPaint draws the buttons with
        ' less flicker.
        SetStyle(ControlStyles.ContainerControl Or ControlStyles.AllPaintingInWmPaint _
            Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
        MyBase.Appearance = ToolBarAppearance.Flat
        MyBase.Divider = False


    End Sub

    Private mbtnDropDown As ToolBarButton
    ''' <summary>
    ''' Backs DropDownAsOne; when True, a click anywhere on a drop-down button is handled as a
    ''' drop-down.
    ''' </summary>
    Private mblnDropDownAsOne As Boolean

    Public Property DropDownAsOne() As Boolean
        Get
            Return mblnDropDownAsOne
        End Get
        Set(ByVal Value As Boolean)
            mblnDropDownAsOne = Value
        End Set

    End Property

    ' Remembers the dropped-down button so that OnPaint frames it.
    Protected Overrides Sub OnButtonDropDown(ByVal e As ToolBarButtonClickEventArgs)
        mbtnDropDown = e.Button
        ' Invalidate queues a repaint, so the next OnPaint sees mbtnDropDown set and draws the
        ' pressed frame.
        Invalidate()
        MyBase.OnButtonDropDown(e)
    End Sub

    ' With DropDownAsOne, a click on the main part of a drop-down button drops it down too.
    Protected Overrides Sub OnButtonClick(ByVal e As ToolBarButtonClickEventArgs)
        If mblnDropDownAsOne AndAlso e.Button.Style = ToolBarButtonStyle.DropDownButton Then
            ' The base OnButtonClick is skipped here, so no ButtonClick is raised for such a
            ' button; the drop-down path runs instead.
            OnButtonDropDown(e)
        Else
            MyBase.OnButtonClick(e)
        End If
    End Sub

    ''' <summary>
    ''' Shadows hide the base setters, so code holding this type cannot undo the flat, divider-free
    ''' look set in the constructor.
    ''' </summary>
    Public Shadows ReadOnly Property Appearance() As ToolBarAppearance
        Get


            Return MyBase.Appearance
        End Get
       
    End Property
    Public Shadows ReadOnly Property Divider() As Boolean
        Get

            Return MyBase.Divider
        End Get
    End Property

    Public Shadows ReadOnly Property BorderStyle() As BorderStyle
        Get
            Return MyBase.BorderStyle


        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim pMouse As Point
        Dim clipRect As Rectangle
        Dim graphics As Graphics
        Dim isMouseDown As Boolean
        Dim button As ToolBarButton
        Dim blend As Blend
        Dim brush As Drawing2D.LinearGradientBrush

        ' Mouse state is read live at paint time rather than taken from an event, so hover and
        ' press reflect where the pointer is now.
        pMouse = PointToClient(MousePosition)
        clipRect = e.ClipRectangle
        graphics = e.Graphics
        isMouseDown = (MouseButtons = Windows.Forms.MouseButtons.Left)

        '-Make a blend
        blend = New Blend
        With blend
            .Positions = New Single(1) {0.0, 1.0}
            .Factors = New Single(1) {}
        End With

        ' Only buttons whose rectangle meets the clip rectangle are redrawn; the others keep their
        ' last painting.
        For Each button In MyBase.Buttons

            Dim buttonRect As Rectangle = button.Rectangle
            If clipRect.IntersectsWith(buttonRect) Then
                'draw the background
                blend.Factors(0) = 0.2
                blend.Factors(1) = 0.2
                ' Both ends of the gradient use the same color, so the blend factors give a
                ' uniform fill.
                brush = New Drawing2D.LinearGradientBrush(buttonRect, Color.White, Color.White, LinearGradientMode.Horizontal)
                brush.Blend = blend
                graphics.FillRectangle(brush, buttonRect)
                brush.Dispose()

                Select Case button.Style

                    Case ToolBarButtonStyle.Separator

                        ' Centers the one-pixel line: X=100, Width=8 gives x=100+7\2=103.
                        Dim x As Integer = buttonRect.X + (buttonRect.Width - 1) \ 2
                        graphics.DrawLine(SystemPens.ControlDark, x, buttonRect.Y + 1, x, buttonRect.Bottom - 3)

                    Case ToolBarButtonStyle.PushButton, ToolBarButtonStyle.ToggleButton, ToolBarButtonStyle.DropDownButton ' Draw a button or togglebutton

                        Dim hasDropDownPortion As Boolean = button.Style = ToolBarButtonStyle.DropDownButton AndAlso DropDownArrows
                        Dim isToggle As Boolean = button.Style = ToolBarButtonStyle.ToggleButton AndAlso button.Pushed
                        Dim isHot As Boolean = button.Enabled AndAlso buttonRect.Contains(pMouse)

                        ' Painting related variables
                        Dim x As Integer
                        Dim y As Integer
                        Dim pts(2) As Point
                        Dim dropRect As Rectangle
                        Dim textWidth As Integer
                        Dim textSize As SizeF

                        ' Rectangle is a structure, so this one-pixel inset top and bottom changes
                        ' only the local copy, not the button.
                        buttonRect.Y += 1
                        buttonRect.Height -= 2

                        ' Determine drop-down portion area.
                        If hasDropDownPortion Then
                            ' The 15-pixel arrow area sits at the right edge: X=0, Width=40 gives
                            ' dropRect.X=25.
                            dropRect = New Rectangle(buttonRect.Right - 15, buttonRect.Y, 15, buttonRect.Height)
                        Else
                            ' An empty rectangle has zero width, so textWidth below becomes the
                            ' full button width.
                            dropRect = Rectangle.Empty
                        End If

                        If mbtnDropDown Is button Then 'As drop down button pressed

                            x = buttonRect.Right - 1

                            ' Draw a frame around the button area and around the fly down part
                            graphics.DrawLines(SystemPens.ControlDark, New Point() {buttonRect.Location, New Point(buttonRect.X, buttonRect.Bottom), buttonRect.Location, New Point(x, buttonRect.Y), New Point(x, buttonRect.Bottom)})
                            ' Cleared so the frame shows on a single paint; later repaints draw
                            ' the button normally.
                            mbtnDropDown = Nothing

                        Else ' No drop down button pressed

                            If (isHot OrElse isToggle) Then
                                ' Draw hot background
                                If isMouseDown Then
                                    blend.Factors(0) = 0.6
                                    blend.Factors(1) = 0.6
                                Else
                                    blend.Factors(0) = 0.7
                                    blend.Factors(1) = 0.7
                                End If
                                brush = New Drawing2D.LinearGradientBrush(buttonRect, Color.White, Color.White, LinearGradientMode.Horizontal)
                                brush.Blend = blend
                                graphics.FillRectangle(brush, buttonRect)
                                brush.Dispose()

                                ' Draw border
                                graphics.DrawRectangle(SystemPens.Highlight, buttonRect.X, buttonRect.Y, buttonRect.Width - 1, buttonRect.Height - 1)

                                ' Draw drop-down backgroud
                                If hasDropDownPortion Then
                                    If isMouseDown Then
                                        blend.Factors(0) = 0.7
                                        blend.Factors(1) = 0.7

                                        ' With factor 0.7 at both ends, every point is 70% of the
                                        ' way from Highlight to Info, a uniform tint.
                                        brush = New Drawing2D.LinearGradientBrush(dropRect, SystemColors.Highlight, SystemColors.Info, LinearGradientMode.Horizontal)
                                        brush.Blend = blend
                                        graphics.FillRectangle(brush, dropRect)
                                        brush.Dispose()
                                        graphics.DrawRectangle(SystemPens.Highlight, dropRect.X, dropRect.Y, dropRect.Width - 1, dropRect.Height - 1)
                                    Else
                                        ' When not pressed, only a divider line is drawn between
                                        ' the main part and the arrow area.
                                        graphics.DrawLines(SystemPens.Highlight, New Point() {dropRect.Location, New Point(dropRect.X, dropRect.Bottom - 1)})
                                    End If
                                End If
                            End If

                        End If

                        ' Draw arrow
                        If hasDropDownPortion Then
                            x = dropRect.X + 2
                            ' Vertically centers a 4-pixel-high arrow: Y=1, Height=20 gives y=9,
                            ' so the points are (29,9), (37,9) and (33,13) when dropRect.X is 25,
                            ' a downward triangle 8 pixels wide.
                            y = dropRect.Y + (dropRect.Height - 4) \ 2
                            pts(0) = New Point(x + 2, y)
                            pts(1) = New Point(x + 10, y)
                            pts(2) = New Point(x + 6, y + 4)

                            If button.Enabled Then
                                graphics.FillPolygon(SystemBrushes.ControlDarkDark, pts)
                            Else
                                graphics.FillPolygon(SystemBrushes.ControlDark, pts)
                            End If
                        End If

                        ' Draw text
                        textWidth = buttonRect.Width - dropRect.Width

                        If button.Text <> String.Empty Then
                            textSize = graphics.MeasureString(button.Text, Font)
                            If TextAlign = ToolBarTextAlign.Right Then
                                ' Right-aligned text follows the image and centers in the space
                                ' left over: textWidth 60, image 16, text 30 gives
                                ' x=X+16+7+2=X+25.
                                x = buttonRect.X + Me.ImageSize.Width + ((textWidth - Me.ImageSize.Width - Convert.ToInt32(textSize.Width)) \ 2) + 2
                                y = buttonRect.Y + (buttonRect.Height - Convert.ToInt32(textSize.Height)) \ 2
                            Else
                                x = buttonRect.X + (textWidth - Convert.ToInt32(textSize.Width)) \ 2
                                ' Text below the image centers horizontally and sits under the
                                ' image height.
                                y = buttonRect.Y + Me.ImageSize.Height + ((buttonRect.Height - Me.ImageSize.Height - Convert.ToInt32(textSize.Height)) \ 2) + 2
                            End If

                            If button.Enabled Then
                                graphics.DrawString(button.Text, Font, SystemBrushes.ControlText, x, y)
                            Else
                                graphics.DrawString(button.Text, Font, SystemBrushes.ControlDark, x, y)
                            End If

                        Else
                            ' An empty size lets the image placement below use zero text width.
                            textSize = SizeF.Empty
                        End If

                        ' If there is an image, draw it
                        If button.ImageIndex <> -1 AndAlso Not ImageList Is Nothing AndAlso button.ImageIndex < ImageList.Images.Count Then
                            If TextAlign = ToolBarTextAlign.Right Then
                                ' Offsets the image by the same slack as the text: textWidth 60,
                                ' image 16, text 30 gives x=X+8, left of the text at X+25.
                                x = buttonRect.X + ((textWidth - Me.ImageSize.Width - Convert.ToInt32(textSize.Width)) \ 2) + 1
                            Else
                                x = buttonRect.X + ((textWidth - Me.ImageSize.Width) \ 2) + 1
                            End If

                            y = buttonRect.Y + 2
                            Dim image As Image = ImageList.Images(button.ImageIndex)
                            If Not button.Enabled Then
                                If isToggle Then
                                    ' A disabled toggled button moves up and left by one pixel,
                                    ' like the raised image below.
                                    x -= 1
                                    y -= 1
                                End If
                                ControlPaint.DrawImageDisabled(graphics, image, x, y, System.Drawing.Color.Red)
                            Else

                                If (isHot OrElse isToggle) AndAlso Not isMouseDown Then
                                    ' Draws a gray copy first, then moves up-left by one pixel so
                                    ' the colored image drawn after it looks raised over a shadow;
                                    ' while the mouse is down this is skipped, so the image stays
                                    ' flat.
                                    ControlPaint.DrawImageDisabled(graphics, image, x, y, System.Drawing.Color.Red)
                                    x -= 1
                                    y -= 1
                                End If
                                graphics.DrawImage(image, x, y)
                            End If
                        End If
                End Select
            End If

        Next

    End Sub

End Class
