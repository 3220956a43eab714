Imports System.IO
Imports Xunit

Public Class StartTests

    ' Job 1: without a stored key the licence dialog comes first, modal; then the main window.
    <Fact> Public Sub StartAsksForTheKeyThenShowsTheMainWindow()
        Dim mainShown As Boolean
        Dim dialogShownModal = ProgramRun.Run("", Sub(form) mainShown = form.Visible)
        Assert.True(dialogShownModal)
        Assert.True(mainShown)
    End Sub

    ' Job 2: a wrong or empty key stores nothing and the main window opens without List_cmd.
    <Theory, InlineData("wrong key"), InlineData("")>
    Public Sub WrongOrEmptyKeyStoresNothingAndHidesListCommand(ByVal key As String)
        Dim listShown As Boolean = True
        ProgramRun.Run(key, Sub(form) listShown = form.List_cmd.Visible)
        Assert.Equal(2, INI_write.Run_SW)
        Assert.False(listShown)
        Assert.False(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, INI_write.INIfile)))
    End Sub

    ' Job 4: a borderless form filled by the skin, List_cmd in front, the title in the header.
    <Fact> Public Sub MainWindowIsFramedByTheSkin()
        ProgramRun.Run("",
            Sub(form)
                Assert.Equal(Windows.Forms.FormBorderStyle.None, form.FormBorderStyle)
                Assert.Equal(form.ClientRectangle, form.Theme1.Bounds)
                Assert.True(form.Controls.GetChildIndex(form.List_cmd) < form.Controls.GetChildIndex(form.Theme1))
                Assert.Equal(form.Text, form.Theme1.HeaderControl.HeadLabel.Text)
            End Sub)
    End Sub

End Class
