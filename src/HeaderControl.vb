''' <summary>
''' Sets the control's background to the image held by BackImage each time the control paints.
''' </summary>
Public Class HeaderControl

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    Private Sub HeaderControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Me.BackgroundImage = Me.BackImage.Image
    End Sub

End Class
