''' <summary>
''' A custom-drawn button control that paints one image from an assigned ImageList to match its
''' current mouse state, then adds a border and a centered caption. The mouse and focus overrides
''' update _MouseButtonState and _HasFocus and call Invalidate. OnPaint reads that state back to
''' choose the image, border and text. The image index properties and ImageList only store a value
''' and request a repaint, so they can be set in any order. In the designer, DisplayImageState
''' replaces the live mouse state when choosing the image.
''' </summary>
Public Class lanreTec

    Dim _UpImageIndex As Integer
    Dim _HoverImageIndex As Integer
    Dim _DownImageIndex As Integer
    Dim _NotEnableImageIndex As Integer
    ''' <summary>
    ''' Set and cleared only by the focus overrides; OnPaint uses it to draw the orange border while
    ''' the button is idle.
    ''' </summary>
    Dim _HasFocus As Boolean
    Dim _ImageList As ImageList
    ''' <summary>
    ''' Live state driven by mouse events; it starts as Up, the enum's zero value, and it also picks
    ''' the border, even at design time.
    ''' </summary>
    Dim _MouseButtonState As MouseButtonStates
    ''' <summary>
    ''' Preview state chosen in the designer; OnPaint uses it for the image only when DesignMode is
    ''' true.
    ''' </summary>
    Dim _DesignTimeDisplayState As MouseButtonStates

    ' This is the default designer constructor.
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Requests a repaint; the ImageList setter goes through here, while the index setters call
    ''' Invalidate directly with the same effect.
    ''' </summary>
    Private Sub UpdateDisplay()
        Me.Invalidate()
    End Sub
    ' Exposed Member Properties
    Property NotEnableImageIndex() As Integer
        Get
            Return _NotEnableImageIndex
        End Get
        Set(ByVal Value As Integer)
            _NotEnableImageIndex = Value
            Me.Invalidate()
        End Set
    End Property

    Property HoverImageIndex() As Integer
        Get
            Return _HoverImageIndex
        End Get
        Set(ByVal Value As Integer)
            _HoverImageIndex = Value
            Me.Invalidate()
        End Set
    End Property

    Property UpImageIndex() As Integer
        Get
            Return _UpImageIndex
        End Get
        Set(ByVal Value As Integer)
            _UpImageIndex = Value
            Me.Invalidate()
        End Set
    End Property

    Property DownImageIndex() As Integer
        Get
            Return _DownImageIndex
        End Get
        Set(ByVal Value As Integer)
            _DownImageIndex = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Exposes the design-time preview state, not the live mouse state, so changing it at run time
    ''' does not change the image shown.
    ''' </summary>
    Property DisplayImageState() As MouseButtonStates
        Get
            Return _DesignTimeDisplayState
        End Get
        Set(ByVal Value As MouseButtonStates)
            _DesignTimeDisplayState = Value
            Me.Invalidate()
        End Set
    End Property

    ' Overridden Control Events
    Protected Overrides Sub OnMouseEnter(ByVal eventargs As EventArgs)
        MyBase.OnMouseEnter(eventargs)

        _MouseButtonState = MouseButtonStates.Hover
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal eventargs As EventArgs)
        MyBase.OnMouseLeave(eventargs)
        _MouseButtonState = MouseButtonStates.Up
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        MyBase.OnMouseDown(mevent)
        _MouseButtonState = MouseButtonStates.Down
        ' Taking focus raises OnGotFocus, but the Down state makes OnPaint draw the blue border
        ' rather than the orange focus border.
        Focus()
        MyBase.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
        MyBase.OnMouseUp(mevent)
        ' Returns to Hover rather than Up because the pointer is taken to be still over the
        ' control; OnMouseLeave later sets Up.
        _MouseButtonState = MouseButtonStates.Hover
        MyBase.Invalidate()
    End Sub

    ' Overridden viewer Events for drawing
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        ' Never changed, so the enabled branch always draws the caption.
        Dim showText As Boolean = True

        Dim _Graphics As Graphics = e.Graphics

        MyBase.OnPaint(e)

        ' Check the state of the control to paint either the
        ' Normal OR NotEnabled Button Image


        If Me.Enabled = True Then
            ' A missing ImageList, an index outside the list, or a state with no matching case
            ' makes this block throw; the exception is caught, the image is skipped, and the
            ' border and text are still drawn.
            Try
                Dim buttonState As MouseButtonStates

                ' See if state is in "design time"
                If (Me.DesignMode) Then
                    buttonState = Me._DesignTimeDisplayState
                Else
                    buttonState = _MouseButtonState
                End If

                Dim buttonImage As Image
                ' Display appropriate button image
                Select Case buttonState
                    Case MouseButtonStates.Down
                        buttonImage = Me.ImageList.Images(_DownImageIndex)
                    Case MouseButtonStates.Hover
                        buttonImage = Me.ImageList.Images(_HoverImageIndex)
                    Case MouseButtonStates.Up
                        buttonImage = Me.ImageList.Images(_UpImageIndex)
                End Select
                ' Drawn at its own size from the top-left corner, so the image is not stretched to
                ' the control's bounds.
                e.Graphics.DrawImage(buttonImage, 0, 0, buttonImage.Width, buttonImage.Height)
            Catch ex As Exception
            End Try

            ' Show Focus Rectangle

            If _MouseButtonState = MouseButtonStates.Up And Me._HasFocus Then
                ' Idle with focus gives a 4-pixel dark orange frame; idle without focus gives no
                ' frame.
                Dim FocusRectangle As Rectangle = _
                New Rectangle(0, 0, Me.Size.Width, Size.Height)
                Dim Pen As New Pen(Color.DarkOrange, 4)
                _Graphics.DrawRectangle(Pen, FocusRectangle)
                Pen.Dispose()
            ElseIf _MouseButtonState <> MouseButtonStates.Up Then
                ' Hover or Down gives a 2-pixel blue frame whether or not the control has focus.
                Dim FocusRectangle As Rectangle = _
                New Rectangle(0, 0, Me.Size.Width, Me.Size.Height)
                Dim Pen As New Pen(Color.Blue, 2)
                _Graphics.DrawRectangle(Pen, FocusRectangle)
                Pen.Dispose()
            End If

            If showText Then
                Dim brush As New SolidBrush(Me.ForeColor)
                Dim stringFormat As New StringFormat
                stringFormat.Alignment = StringAlignment.Center
                ' Center alignment makes x the text's horizontal midpoint, and y is raised by half
                ' a font height: a 100 by 40 control with a 14-pixel font draws at x 50, y 13.
                _Graphics.DrawString(Me.Text, Me.Font, brush, Me.Size.Width / 2, Me.Size.Height / 2 - Me.Font.Height / 2, stringFormat)
                brush.Dispose()
                stringFormat.Dispose()
            End If

        Else

            ' When disabled, only the NotEnable image and the caption are drawn, with no border; a
            ' failure before DrawString also skips the caption.
            Try
                Dim buttonImage As Image


                buttonImage = Me.ImageList.Images(_NotEnableImageIndex)
                e.Graphics.DrawImage(buttonImage, 0, 0, buttonImage.Width, buttonImage.Height)

                Dim brush As New SolidBrush(Me.ForeColor)
                Dim stringFormat As New StringFormat
                stringFormat.Alignment = StringAlignment.Center
                _Graphics.DrawString(Me.Text, Me.Font, brush, Me.Size.Width / 2, Me.Size.Height / 2 - Me.Font.Height / 2, stringFormat)
                brush.Dispose()
                stringFormat.Dispose()

            Catch ex As Exception
            End Try

        End If

    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        _HasFocus = True
        Invalidate()
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        _HasFocus = False
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub


    Property ImageList() As ImageList
        Get
            Return _ImageList
        End Get
        Set(ByVal Value As ImageList)
            _ImageList = Value

            Me.UpdateDisplay()

        End Set
    End Property


    Private Sub lanreTec_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged

    End Sub
    ''' <summary>
    ''' Up is zero, so a new control starts in Up for both the live and the design-time state.
    ''' </summary>
    Public Enum MouseButtonStates
        Up = 0
        Hover = 1
        Down = 2
    End Enum

End Class
