' Places one of each control on a form, at fixed places, with pictures drawn in code.
Module Program

    ' One plain square a colour, in the order of the colours given.
    Function MakeImages(ByVal side As Integer, ByVal ParamArray colors() As Color) As ImageList
        ' Each colour becomes one square in the list, so image index n is the nth colour given;
        ' the four colours in Main give indexes 0 to 3.
        Dim list As New ImageList()
        list.ColorDepth = ColorDepth.Depth32Bit
        ' ImageSize is set to the side length, so the list holds the squares at their drawn size.
        list.ImageSize = New Size(side, side)
        For Each c As Color In colors
            Dim square As New Bitmap(side, side)
            ' Using disposes only the Graphics after it fills the square; the bitmap itself goes
            ' on into the list.
            Using g As Graphics = Graphics.FromImage(square)
                g.Clear(c)
            End Using
            list.Images.Add(square)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Main builds every control against the image lists made here, then Application.Run shows the
    ''' form and blocks until it closes.
    ''' </summary>
    Sub Main()
        ' Up, Hover, Down and NotEnable pictures.
        Dim states As ImageList = MakeImages(32, Color.LightGreen, Color.Gold, Color.Tomato, Color.Silver)
        Dim form As New Form()
        form.Text = "Controls example"
        form.ClientSize = New Size(480, 220)

        ' Only Location is set for this button; the tests show an ImageButton takes its size from
        ' its ImageList.
        Dim button As New ImageButtonLib.ImageButton()
        button.Location = New Point(20, 80)
        button.ImageList = states
        button.UpImageIndex = 0
        button.HoverImageIndex = 1
        button.DownImageIndex = 2

        Dim tec As New lanreTec.lanreTec()
        tec.SetBounds(80, 80, 100, 40)
        tec.Text = "lanreTec"
        tec.ImageList = states
        tec.UpImageIndex = 0
        tec.HoverImageIndex = 1
        tec.DownImageIndex = 2

        ' This copy sets only NotEnableImageIndex 3 (Silver) and is disabled, so the tests expect
        ' it to show the Silver square instead of a state picture.
        Dim disabledTec As New lanreTec.lanreTec()
        disabledTec.SetBounds(200, 80, 100, 40)
        disabledTec.Text = "disabled"
        disabledTec.ImageList = states
        disabledTec.NotEnableImageIndex = 3
        disabledTec.Enabled = False

        Dim dor As New elveDor.elveDor()
        dor.SetBounds(320, 80, 120, 40)
        dor.Text = "elveDor"
        dor.ImageList = states
        dor.UpImageIndex = 0
        dor.HoverImageIndex = 1
        dor.DownImageIndex = 2

        Dim combo As New DorveVan.Controls.drarodorComboBox()
        combo.SetBounds(20, 160, 150, 24)
        combo.Items.AddRange(New Object() {"First item", "Second item", "Third item"})

        ' The toolbar gets its own list with a single 16-pixel square, so 0 is its only valid
        ' ImageIndex.
        Dim bar As New dranoRen.DorveVan.Component.dranoRen()
        bar.ImageList = MakeImages(16, Color.SteelBlue)
        bar.Buttons.Add(New ToolBarButton("Push") With {.ImageIndex = 0})
        bar.Buttons.Add(New ToolBarButton("Toggle") With {.Style = ToolBarButtonStyle.ToggleButton})
        bar.Buttons.Add(New ToolBarButton() With {.Style = ToolBarButtonStyle.Separator})
        ' The drop-down button carries a ContextMenu with two items, which the toolbar can open
        ' from its arrow.
        bar.Buttons.Add(New ToolBarButton("Drop") With {.Style = ToolBarButtonStyle.DropDownButton,
            .DropDownMenu = New ContextMenu(New MenuItem() {New MenuItem("One"), New MenuItem("Two")})})

        ' The controls go onto the form together, before the form is shown.
        form.Controls.AddRange(New Control() {button, tec, disabledTec, dor, combo, bar})
        Application.Run(form)
    End Sub

End Module
