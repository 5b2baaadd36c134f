' ImageButton, lanreTec and elveDor: the picture follows the mouse, the frame the focus.
Public Class ImageControlsTests

    ''' <summary>
    ''' CallByName sets the properties late-bound, so one helper fits all three control types;
    ''' indexes 0, 1 and 2 are Lime, Yellow and Red, and Silver at 3 is left for tests that set
    ''' NotEnableImageIndex.
    ''' </summary>
    Private Shared Function Setup(Of T As Control)(ByVal target As T) As T
        Dim list As ImageList = Squares(16, StateColors)
        CallByName(target, "ImageList", CallType.Let, list)
        CallByName(target, "UpImageIndex", CallType.Let, 0)
        CallByName(target, "HoverImageIndex", CallType.Let, 1)
        CallByName(target, "DownImageIndex", CallType.Let, 2)
        Return target
    End Function

    <Fact>
    Public Sub ImageButton_FollowsTheMouseAndWidensItsBorderWhenFocused()
        Dim b = Setup(New ImageButtonLib.ImageButton())
        ' Placed at 120, 40 so it does not overlap the text box that ShowOn adds first.
        b.Location = New Point(120, 40)
        Using ShowOn(b)
            Dim bmp = Snap(b)
            AssertPixel(Color.Lime, bmp, 8, 8)
            ' Unfocused, the border is a single DarkGray column at x = 0, and x = 1 already shows
            ' the Lime image.
            AssertPixel(Color.DarkGray, bmp, 0, 8)
            AssertPixel(Color.Lime, bmp, 1, 8)
            Raise(b, "OnMouseEnter", EventArgs.Empty)
            bmp = Snap(b)
            AssertPixel(Color.Yellow, bmp, 8, 8)
            ' Hovering turns the image Yellow and the border Blue.
            AssertPixel(Color.Blue, bmp, 0, 8)
            Raise(b, "OnMouseDown", Press())
            AssertPixel(Color.Red, Snap(b), 8, 8)
            ' The mouse press moves focus from the text box to the button.
            Assert.True(b.Focused)
            Raise(b, "OnMouseUp", Press())
            AssertPixel(Color.Yellow, Snap(b), 8, 8)
            Raise(b, "OnMouseLeave", EventArgs.Empty)
            bmp = Snap(b)
            AssertPixel(Color.Lime, bmp, 8, 8)
            AssertPixel(Color.DarkGray, bmp, 0, 8)
            ' After the mouse leaves, the button is still focused, so DarkGray now covers x = 1 as
            ' well: the border has widened.
            AssertPixel(Color.DarkGray, bmp, 1, 8)
        End Using
    End Sub

    <Fact>
    Public Sub ImageButton_SizesItselfFromItsImageList()
        Dim b As New ImageButtonLib.ImageButton()
        b.Width = 50
        ' With no ImageList the size stays 23 by 22 and the width of 50 is refused; a 16-pixel
        ' list gives 18 by 18, the image plus one pixel on each side, and later widths are refused
        ' again.
        Assert.Equal(New Size(23, 22), b.Size)
        b.ImageList = Squares(16, Color.Lime)
        Assert.Equal(New Size(18, 18), b.Size)
        b.Width = 50
        Assert.Equal(New Size(18, 18), b.Size)
    End Sub

    <Fact>
    Public Sub LanreTec_DrawsStateImageCaptionAndFramesAndTheDisabledImage()
        Dim t = Setup(New lanreTec.lanreTec())
        t.SetBounds(120, 40, 100, 40)
        t.Text = "Go"
        Dim off = Setup(New lanreTec.lanreTec())
        off.SetBounds(120, 80, 100, 40)
        off.Text = "Go"
        off.NotEnableImageIndex = 3
        off.Enabled = False
        ' The caption band spans x 35 to 64 and y 12 to 27, around the centre of a 100 by 40
        ' control.
        Dim caption As New Rectangle(35, 12, 30, 16)
        Using ShowOn(t, off)
            Dim bmp = Snap(t)
            AssertPixel(Color.Lime, bmp, 0, 0)
            ' Idle and unfocused, lanreTec draws no frame; the Blue frame at x = 0 shows only
            ' while the mouse is over it.
            AssertPixel(t.BackColor, bmp, 0, 20)
            Assert.True(HasInk(bmp, caption))
            Raise(t, "OnMouseEnter", EventArgs.Empty)
            bmp = Snap(t)
            AssertPixel(Color.Yellow, bmp, 8, 8)
            AssertPixel(Color.Blue, bmp, 0, 20)
            AssertPixel(t.BackColor, bmp, 3, 20)
            Raise(t, "OnMouseDown", Press())
            AssertPixel(Color.Red, Snap(t), 8, 8)
            Raise(t, "OnMouseUp", Press())
            Raise(t, "OnMouseLeave", EventArgs.Empty)
            bmp = Snap(t)
            AssertPixel(Color.Lime, bmp, 8, 8)
            ' The press left lanreTec focused, so after the mouse leaves a DarkOrange frame shows
            ' at x = 1.
            AssertPixel(Color.DarkOrange, bmp, 1, 20)
            bmp = Snap(off)
            ' The disabled copy shows its Silver image and no frame, but its caption is still
            ' drawn.
            AssertPixel(Color.Silver, bmp, 8, 8)
            AssertPixel(off.BackColor, bmp, 0, 20)
            Assert.True(HasInk(bmp, caption))
        End Using
    End Sub

    <Fact>
    Public Sub ElveDor_DrawsStateImageCaptionAndBorder()
        Dim d = Setup(New elveDor.elveDor())
        d.SetBounds(120, 40, 120, 40)
        d.Text = "Go"
        Using ShowOn(d)
            Dim bmp = Snap(d)
            AssertPixel(Color.Lime, bmp, 16, 16)
            ' The image ends at x = 16 on row 8, with back colour at x = 17.
            AssertPixel(d.BackColor, bmp, 17, 8)
            ' elveDor has a one-pixel DarkOrange line at x = 1 even when idle, with back colour at
            ' x = 2.
            AssertPixel(Color.DarkOrange, bmp, 1, 25)
            AssertPixel(d.BackColor, bmp, 2, 25)
            Assert.True(HasInk(bmp, New Rectangle(45, 12, 30, 16)))
            Raise(d, "OnMouseEnter", EventArgs.Empty)
            bmp = Snap(d)
            AssertPixel(Color.Yellow, bmp, 8, 8)
            AssertPixel(Color.Blue, bmp, 1, 25)
            Raise(d, "OnMouseDown", Press())
            AssertPixel(Color.Red, Snap(d), 8, 8)
            Raise(d, "OnMouseUp", Press())
            Raise(d, "OnMouseLeave", EventArgs.Empty)
            bmp = Snap(d)
            AssertPixel(Color.Lime, bmp, 8, 8)
            AssertPixel(Color.DarkOrange, bmp, 2, 25)
        End Using
    End Sub

    <Fact>
    Public Sub NewImageList_RepaintsLanreTecAndElveDor()
        Dim t As New lanreTec.lanreTec()
        Dim d As New elveDor.elveDor()
        d.Top = 60
        Using ShowOn(t, d)
            For Each c As Control In New Control() {t, d}
                Dim repaints As Integer = 0
                ' Each control has its own counter, so a repaint of one cannot satisfy the check
                ' for the other.
                AddHandler c.Invalidated, Sub() repaints += 1
                CallByName(c, "ImageList", CallType.Let, Squares(16, Color.Lime))
                Assert.True(repaints > 0, c.GetType().Name)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub InADesigner_DisplayImageStateChoosesThePicture()
        Dim controls As Control() = {
            Setup(New ImageButtonLib.ImageButton()), Setup(New lanreTec.lanreTec()), Setup(New elveDor.elveDor())}
        For i As Integer = 0 To 2
            ' DesignSite makes DesignMode True; with DisplayImageState 2, every control is
            ' expected to show the Red Down picture with no mouse input.
            controls(i).Site = New DesignSite(controls(i))
            controls(i).SetBounds(0, 40 * i, 60, 30)
            CallByName(controls(i), "DisplayImageState", CallType.Let, 2)
        Next
        ' The array goes straight into ShowOn's ParamArray.
        Using ShowOn(controls)
            For Each c As Control In controls
                AssertPixel(Color.Red, Snap(c), 8, 8)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub WithoutImageList_BorderAndCaptionStillDraw()
        Dim b As New ImageButtonLib.ImageButton()
        Dim t As New lanreTec.lanreTec()
        t.SetBounds(0, 30, 100, 40)
        t.Text = "Go"
        Dim d As New elveDor.elveDor()
        d.SetBounds(0, 80, 100, 40)
        d.Text = "Go"
        Using ShowOn(b, t, d)
            ' Even with no ImageList, ImageButton draws its DarkGray border, lanreTec and elveDor
            ' draw their captions, and elveDor draws its DarkOrange line.
            AssertPixel(Color.DarkGray, Snap(b), 0, 8)
            Assert.True(HasInk(Snap(t), New Rectangle(35, 12, 30, 16)))
            Dim bmp = Snap(d)
            AssertPixel(Color.DarkOrange, bmp, 1, 25)
            Assert.True(HasInk(bmp, New Rectangle(35, 12, 30, 16)))
        End Using
    End Sub

End Class
