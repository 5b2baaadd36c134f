' Shows the real controls on a form, drives them through their own On... methods and reads
' back what they draw.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Ui

    ' Up, Hover, Down and NotEnable pictures, one plain colour each.
    Public ReadOnly StateColors As Color() = {Color.Lime, Color.Yellow, Color.Red, Color.Silver}

    Function Squares(ByVal side As Integer, ByVal ParamArray colors() As Color) As ImageList
        Dim list As New ImageList()
        list.ColorDepth = ColorDepth.Depth32Bit
        list.ImageSize = New Size(side, side)
        For Each c As Color In colors
            Dim square As New Bitmap(side, side)
            Using g As Graphics = Graphics.FromImage(square)
                g.Clear(c)
            End Using
            list.Images.Add(square)
        Next
        Return list
    End Function

    ' A shown form whose first control is a text box, so the control under test starts unfocused.
    Function ShowOn(ByVal ParamArray controls() As Control) As Form
        Dim form As New Form()
        form.ClientSize = New Size(300, 120)
        form.Controls.Add(New TextBox())
        form.Controls.AddRange(controls)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Sub Raise(ByVal target As Object, ByVal name As String, ByVal e As EventArgs)
        target.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    Function Press() As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
    End Function

    Function Snap(ByVal target As Control) As Bitmap
        Dim bmp As New Bitmap(target.Width, target.Height)
        target.DrawToBitmap(bmp, New Rectangle(Point.Empty, target.Size))
        Return bmp
    End Function

    Sub AssertPixel(ByVal expected As Color, ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer)
        Assert.Equal(expected.ToArgb().ToString("X8"), bmp.GetPixel(x, y).ToArgb().ToString("X8"))
    End Sub

    ' True when some dark pixel of the caption lies in the given band.
    Function HasInk(ByVal bmp As Bitmap, ByVal band As Rectangle) As Boolean
        For x As Integer = band.Left To band.Right - 1
            For y As Integer = band.Top To band.Bottom - 1
                If bmp.GetPixel(x, y).GetBrightness() < 0.3 Then Return True
            Next
        Next
        Return False
    End Function

    ' Sites a control as a designer does, so DesignMode is True.
    Class DesignSite
        Implements ISite
        Private ReadOnly _component As IComponent
        Sub New(ByVal component As IComponent)
            _component = component
        End Sub
        Public ReadOnly Property Component As IComponent Implements ISite.Component
            Get
                Return _component
            End Get
        End Property
        Public ReadOnly Property Container As IContainer Implements ISite.Container
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property DesignMode As Boolean Implements ISite.DesignMode
            Get
                Return True
            End Get
        End Property
        Public Property Name As String Implements ISite.Name
        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Nothing
        End Function
    End Class

End Module
