' Draws a button from three images in an assigned ImageList, picking one by mouse state (up,
' hover, down) and framing it with a border that shows hover, press and focus. The mouse and focus
' overrides update the shared state fields and invalidate, and OnPaint reads them to choose the
' image and border. In design mode the image comes from DisplayImageState instead, so each image
' can be previewed. UpdateDisplay sizes the control to the image size plus a one-pixel margin on
' each side. It runs whenever the image list, the design state or the size changes, so the size
' follows the ImageList.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

<DefaultProperty("DisplayImageState")> _
Public Class ImageButton
    Inherits System.Windows.Forms.Control

    Public Enum MouseButtonStates
        Up
        Hover
        Down
    End Enum

    Private _UpImageIndex As Integer
    Private _HoverImageIndex As Integer
    Private _DownImageIndex As Integer
    Private _HasFocus As Boolean
    Private _ImageList As ImageList
    Private _MouseButtonState As MouseButtonStates
    Private _DesignTimeDisplayState As MouseButtonStates

    ''' <summary>
    ''' For 16x16 images the control becomes 18x18, which leaves room for the one-pixel border.
    ''' Without an image list it falls back to 23x22.
    ''' </summary>
    Private Sub UpdateDisplay()

        If IsNothing(ImageList) Then

            MyBase.Size = New Drawing.Size(23, 22)

        Else

            MyBase.Size = New Drawing.Size(ImageList.ImageSize.Width + 2, ImageList.ImageSize.Height + 2)

        End If

        Invalidate()

    End Sub

    <Category("Behavior")> _
    Public Property HoverImageIndex() As Integer
        Get
            Return _HoverImageIndex
        End Get
        Set(ByVal value As Integer)
            ' Index setters only repaint, because the control size depends on the image list
            ' alone.
            _HoverImageIndex = value
            Invalidate()
        End Set
    End Property

    <Category("Behavior")> _
    Public Property UpImageIndex() As Integer
        Get
            Return _UpImageIndex
        End Get
        Set(ByVal value As Integer)
            _UpImageIndex = value
            Invalidate()
        End Set
    End Property

    <Category("Behavior")> _
    Public Property DownImageIndex() As Integer
        Get
            Return _DownImageIndex
        End Get
        Set(ByVal value As Integer)
            _DownImageIndex = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' OnPaint reads this state only in DesignMode, to preview the chosen image in the designer.
    ''' </summary>
    <Category("Design"), DesignOnly(True), DefaultValue(MouseButtonStates.Up)> _
    Public Property DisplayImageState() As MouseButtonStates
        Get
            Return _DesignTimeDisplayState
        End Get
        Set(ByVal value As MouseButtonStates)
            _DesignTimeDisplayState = value
            UpdateDisplay()
        End Set
    End Property

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseEnter(eventargs)
        _MouseButtonState = MouseButtonStates.Hover
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
        MyBase.OnMouseLeave(eventargs)
        _MouseButtonState = MouseButtonStates.Up
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(mevent)
        _MouseButtonState = MouseButtonStates.Down
        ' Pressing takes keyboard focus, which OnGotFocus records for the focus border.
        Focus()
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(mevent)
        ' After release the pointer is still over the control, so the state returns to Hover
        ' rather than Up.
        _MouseButtonState = MouseButtonStates.Hover
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        MyBase.OnPaint(e)
        '--- step 1: draw correct image ---
        Dim bForDisplay As System.Drawing.Image

        Dim BState As MouseButtonStates
        If DesignMode Then
            BState = _DesignTimeDisplayState
        Else
            BState = _MouseButtonState
        End If

        ' A missing ImageList or an out-of-range index throws here, and the catch skips the image
        ' so only the border is drawn.
        Try
            Select Case BState
                Case MouseButtonStates.Down
                    bForDisplay = ImageList.Images(_DownImageIndex)
                Case MouseButtonStates.Hover
                    bForDisplay = ImageList.Images(_HoverImageIndex)
                Case MouseButtonStates.Up
                    bForDisplay = ImageList.Images(_UpImageIndex)
            End Select
            g.DrawImage(bForDisplay, 1, 1, bForDisplay.Width, bForDisplay.Height)

        Catch ex As Exception
            'empty
        End Try

        '--- step 2: draw aggregated rectangle ---
        Dim rectBorderColor As Drawing.Color

        ' The border colour uses the runtime state even in the designer, where that state stays Up
        ' (dark gray).
        If _MouseButtonState = MouseButtonStates.Up Then
            rectBorderColor = Drawing.Color.DarkGray
        Else
            rectBorderColor = Drawing.Color.Blue
        End If

        Dim iWidth As Integer
        ' The thick border appears only when the control is focused and the mouse is neither over
        ' it nor pressing it.
        If _HasFocus And (_MouseButtonState = MouseButtonStates.Up) Then
            iWidth = 2
        Else
            iWidth = 1
        End If

        Dim p As New Drawing.Pen(rectBorderColor, iWidth)
        ' The inset keeps a centred pen inside the control: at width 1 on 18x18 the rectangle is
        ' (0,0,17,17), and at width 2 it is (1,1,16,16).
        Dim r As Drawing.Rectangle = New Drawing.Rectangle( _
            iWidth - 1, iWidth - 1, Size.Width - iWidth, Size.Height - iWidth)
        g.DrawRectangle(p, r)
        p.Dispose()

    End Sub

    <Browsable(False)> _
    Public ReadOnly Property Text() As String
        Get
            Return String.Empty
        End Get
    End Property

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        ' Any outside resize is immediately overridden by the size derived from the image list.
        UpdateDisplay()
        MyBase.OnSizeChanged(e)
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' The flag only affects the border width in OnPaint.
        _HasFocus = True
        Invalidate()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        _HasFocus = False
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub

    Public Property ImageList() As ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal value As ImageList)
            _ImageList = value
            UpdateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Size is read-only and not serialized because UpdateDisplay derives it from the ImageList.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Size() As Drawing.Size
        Get
            Return MyBase.Size
        End Get
    End Property

End Class
