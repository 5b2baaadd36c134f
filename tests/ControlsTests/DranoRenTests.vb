' dranoRen paints its own buttons and joins its drop-down frame and DropDownAsOne.
Public Class DranoRenTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test starts with a fresh
    ''' toolbar and fresh buttons.
    ''' </summary>
    Private ReadOnly bar As New dranoRen.DorveVan.Component.dranoRen()
    Private ReadOnly push As New ToolBarButton("Push") With {.ImageIndex = 0}
    Private ReadOnly toggle As New ToolBarButton("Toggle") With {.Style = ToolBarButtonStyle.ToggleButton}
    Private ReadOnly separator As New ToolBarButton() With {.Style = ToolBarButtonStyle.Separator}
    Private ReadOnly drop As New ToolBarButton("Drop") With {.Style = ToolBarButtonStyle.DropDownButton}
    Private ReadOnly disabled As New ToolBarButton("Off") With {.ImageIndex = 0, .Enabled = False}

    ''' <summary>
    ''' The toolbar holds one button of each style plus a disabled one; moving the cursor to the
    ''' screen origin keeps any button from starting hot.
    ''' </summary>
    Public Sub New()
        bar.ImageList = Squares(16, Color.Lime)
        bar.Buttons.AddRange(New ToolBarButton() {push, toggle, separator, drop, disabled})
        Cursor.Position = Point.Empty
    End Sub

    ''' <summary>
    ''' Vertical centre of a button; for Y = 2 and Height = 22 it gives 13.
    ''' </summary>
    Private Function MiddleY(ByVal button As ToolBarButton) As Integer
        Return button.Rectangle.Y + button.Rectangle.Height \ 2
    End Function

    <Fact>
    Public Sub PaintsItsOwnLook()
        ' Checks the look of an idle toolbar: a white corner, the Lime image, caption ink below y
        ' + 19, a ControlDark separator line and a ControlDarkDark arrow.
        Using ShowOn(bar)
            Dim bmp = Snap(bar)
            Dim r = push.Rectangle
            AssertPixel(Color.White, bmp, r.Right - 3, r.Y + 3)
            AssertPixel(Color.Lime, bmp, r.X + r.Width \ 2, r.Y + 8)
            Assert.True(HasInk(bmp, New Rectangle(r.X, r.Y + 19, r.Width, r.Height - 19)))
            r = separator.Rectangle
            AssertPixel(SystemColors.ControlDark, bmp, r.X + (r.Width - 1) \ 2, MiddleY(separator))
            r = drop.Rectangle
            ' The arrow pixel sits 7 pixels in from the right and halfway down a 6-pixel band; for
            ' Height 22 that is y + 9.
            AssertPixel(SystemColors.ControlDarkDark, bmp, r.Right - 7, r.Y + (r.Height - 6) \ 2 + 1)
            ' Wrapped into a second row, the arrow stays inside its button.
            bar.Parent.ClientSize = New Size(100, 120)
            r = drop.Rectangle
            Assert.True(r.Y > r.Height, r.ToString())
            AssertPixel(SystemColors.ControlDarkDark, Snap(bar), r.Right - 7, r.Y + (r.Height - 6) \ 2 + 1)
        End Using
    End Sub

    <Fact>
    Public Sub HighlightsHotAndPushedButtonsAndGreysDisabledImages()
        Using ShowOn(bar)
            ' The toggle is pushed and the cursor rests over push, so a hot button and a pushed
            ' button should both show Highlight at their left edge while drop stays White.
            toggle.Pushed = True
            Cursor.Position = bar.PointToScreen(New Point(push.Rectangle.X + 5, MiddleY(push)))
            Dim bmp = Snap(bar)
            AssertPixel(SystemColors.Highlight, bmp, push.Rectangle.X, MiddleY(push))
            AssertPixel(SystemColors.Highlight, bmp, toggle.Rectangle.X, MiddleY(toggle))
            AssertPixel(Color.White, bmp, drop.Rectangle.X, MiddleY(drop))
            Dim r = disabled.Rectangle
            Dim grey = bmp.GetPixel(r.X + r.Width \ 2, r.Y + 8)
            ' Equal red, green and blue channels show the disabled image was drawn grey.
            Assert.True(grey.R = grey.G AndAlso grey.G = grey.B, grey.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub DropDownFramesTheButtonAndDropDownAsOneDropsOnAMainPartClick()
        Dim clicks As Integer = 0
        Dim drops As Integer = 0
        AddHandler bar.ButtonClick, Sub() clicks += 1
        AddHandler bar.ButtonDropDown, Sub() drops += 1
        Using ShowOn(bar)
            ' Raise calls the protected On method directly, so the test needs no real mouse
            ' clicks.
            Raise(bar, "OnButtonDropDown", New ToolBarButtonClickEventArgs(drop))
            Assert.Equal(1, drops)
            AssertPixel(SystemColors.ControlDark, Snap(bar), drop.Rectangle.X, MiddleY(drop))
            Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(drop))
            Assert.Equal(1, clicks)
            ' Once DropDownAsOne is set, a click on drop's main part raises ButtonDropDown instead
            ' of ButtonClick, while push still counts as a click.
            bar.DropDownAsOne = True
            Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(drop))
            Assert.Equal(2, drops)
            Assert.Equal(1, clicks)
            Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(push))
            Assert.Equal(2, clicks)
        End Using
    End Sub

End Class
