Partial Class lanreTec
    Inherits System.Windows.Forms.Control

    ' This is the base class disposal function.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' This is the default designer support code.
    Private components As System.ComponentModel.IContainer

    ' This is the designer support function.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

End Class
