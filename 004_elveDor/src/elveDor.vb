' Draws an image-based control whose picture follows the mouse: entering shows the hover image,
' pressing shows the down image, releasing returns to hover, and leaving returns to up. Each mouse
' and focus handler only records state in a field and calls Invalidate, so OnPaint is the one
' place that renders. OnPaint picks an image from the shared ImageList by state, then draws a
' border whose colour and width depend on state and focus, and finally the centred text. At design
' time the DisplayImageState property chooses the image instead of the mouse.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Public Class elveDor

#Region " Member Declarations "
    Private _UpImageIndex As Integer
    Private _HoverImageIndex As Integer
    Private _DownImageIndex As Integer
    Private _HasFocus As Boolean
    Private _ImageList As ImageList
    ''' <summary>
    ''' Live state written by the mouse handlers; it starts as Up because Up is the enum's zero
    ''' value.
    ''' </summary>
    Private _MouseButtonState As MouseButtonStates
    ''' <summary>
    ''' State used for the image only while DesignMode is true, set through DisplayImageState.
    ''' </summary>
    Private _DesignTimeDisplayState As MouseButtonStates

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

#Region " Private Methods "
    Private Sub UpdateDisplay()
        Invalidate()
    End Sub
#End Region
#Region " Public Properties "
    Public Enum MouseButtonStates
        Up = 0
        Hover = 1
        Down = 2
    End Enum
    Public Property HoverImageIndex() As Integer
        Get
            Return _HoverImageIndex
        End Get
        Set(ByVal Value As Integer)
            _HoverImageIndex = Value
            Invalidate()
        End Set
    End Property
    Public Property UpImageIndex() As Integer
        Get
            Return _UpImageIndex
        End Get
        Set(ByVal Value As Integer)
            _UpImageIndex = Value
            Invalidate()
        End Set
    End Property
    Public Property DownImageIndex() As Integer
        Get
            Return _DownImageIndex
        End Get
        Set(ByVal Value As Integer)
            _DownImageIndex = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Has no effect at run time, where the image follows _MouseButtonState instead.
    ''' </summary>
    Public Property DisplayImageState() As MouseButtonStates
        Get
            Return _DesignTimeDisplayState
        End Get
        Set(ByVal Value As MouseButtonStates)
            _DesignTimeDisplayState = Value
            Invalidate()
        End Set
    End Property
#End Region
#Region " PaintEvent Handlers "
    ' Set the up, hover and down images according to your requirements. Try to match borders, shades etc.

    Protected Overrides Sub OnMouseEnter(ByVal eventargs As EventArgs)
        MyBase.OnMouseEnter(eventargs)
        _MouseButtonState = MouseButtonStates.Hover
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal eventargs As EventArgs)
        MyBase.OnMouseLeave(eventargs)
        ' revert back to up state
        _MouseButtonState = MouseButtonStates.Up
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(mevent)
        ' Focus is taken on every press, which triggers OnGotFocus and so a repaint with the focus
        ' flag set.
        _MouseButtonState = MouseButtonStates.Down
        ' no matter what, give this control the focus
        Focus()
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(mevent)
        ' Release returns to Hover, not Up, since the pointer is still over the control;
        ' OnMouseLeave later sets Up.
        _MouseButtonState = MouseButtonStates.Hover
        Invalidate()
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' All the drawing takes place in this method
        Dim g As Graphics = e.Graphics
        MyBase.OnPaint(e)
        ' Figure out which state the button is in and draw the image accordingly.
        Dim mbState As MouseButtonStates
        Dim image As Image = Nothing
        ' Any failure here, such as no ImageList assigned, an index outside the list or a missing
        ' image, is swallowed, so the border and text are still drawn without a picture.
        Try
            If DesignMode Then
                mbState = _DesignTimeDisplayState
            Else
                mbState = _MouseButtonState
            End If
            Select Case (mbState)
                Case MouseButtonStates.Down
                    image = Me.ImageList.Images(_DownImageIndex)
                Case MouseButtonStates.Hover
                    image = Me.ImageList.Images(_HoverImageIndex)
                Case MouseButtonStates.Up
                    image = Me.ImageList.Images(_UpImageIndex)
            End Select
            ' The image keeps its own size at a one-pixel offset and is not scaled to the control.
            g.DrawImage(image, 1, 1, image.Width, image.Height)
        Catch ex As Exception
            ' do Nothing. Let the default values apply. no images will be drawn
        End Try
        ' Cover all the bases with the focus logic
        Dim colorToUse As Color
        ' The border follows the live mouse state even in design mode, not the design-time state.
        If _MouseButtonState = MouseButtonStates.Up Then
            colorToUse = Color.DarkOrange
        Else
            colorToUse = Color.Blue
        End If
        Dim nPenWidth As Integer
        ' Thick border only when focused and idle; for a 100x30 control a width of 4 gives a 94x24
        ' rectangle (100-4-2, 30-4-2), and a width of 1 gives 97x27.
        If _HasFocus And _MouseButtonState = MouseButtonStates.Up Then nPenWidth = 4 Else nPenWidth = 1
        Dim p As New Pen(colorToUse, nPenWidth)
        ' Now, draw the rectangle.
        Dim rect As New Rectangle(1, 1, Me.Size.Width - nPenWidth - 2, _
                                     Me.Size.Height - nPenWidth - 2)
        g.DrawRectangle(p, rect)
        p.Dispose()

        ' Finally the Text.
        Dim brush As New SolidBrush(Me.ForeColor)
        Dim format As New StringFormat
        format.Alignment = StringAlignment.Center
        ' Center alignment makes X the horizontal middle; Y subtracts half the font height so the
        ' line sits vertically centred, e.g. height 30 and font height 13 give 15-6.5 = 8.5.
        g.DrawString(Me.Text, Me.Font, brush, _
                     Me.Size.Width / 2.0F, _
                     Me.Size.Height / 2.0F - Me.Font.Height / 2.0F, _
                     format)
        brush.Dispose()
        format.Dispose()
    End Sub
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        ' The flag is set before Invalidate so the following paint already uses the focus border.
        _HasFocus = True
        Invalidate()
        MyBase.OnGotFocus(e)
    End Sub
    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        _HasFocus = False
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub
    Public Property ImageList() As ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal Value As ImageList)
            _ImageList = Value
            ' UpdateDisplay only invalidates, so the new list is read on the next paint.
            UpdateDisplay()
        End Set
    End Property
#End Region

End Class
