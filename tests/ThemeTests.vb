Imports System.Windows.Forms
Imports Xunit

Public Class ThemeTests

    ' Job 6: once the main window shows, hover polling runs.
    <Fact> Public Sub ShownWindowStartsHoverPolling()
        ProgramRun.Run("", Sub(form) Assert.True(form.Theme1.TimerTheme.Enabled))
    End Sub

    ' Job 12: the button under the pointer shows its hover image, the others their normal one.
    <Fact> Public Sub ButtonUnderThePointerShowsItsHoverImage()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ProgramRun.PointAt(skin.PictureBox0)
                ProgramRun.Raise(skin.TimerTheme, "OnTick", EventArgs.Empty)
                Assert.Same(skin.PictureBox43.Image, skin.PictureBox0.Image)
                Assert.Same(skin.PictureBox51.Image, skin.PictureBox1.Image)
                Assert.Same(skin.PictureBox61.Image, skin.PictureBox2.Image)
                Assert.Same(skin.PictureBox71.Image, skin.PictureBox3.Image)
                ProgramRun.PointAt(skin.PictureBox3)
                ProgramRun.Raise(skin.TimerTheme, "OnTick", EventArgs.Empty)
                Assert.Same(skin.PictureBox41.Image, skin.PictureBox0.Image)
                Assert.Same(skin.PictureBox73.Image, skin.PictureBox3.Image)
            End Sub)
    End Sub

End Class
