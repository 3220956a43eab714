Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

Public Class ThemeTests

    ' Job 5: corner pieces at the corners, edges stretched between them, buttons from the right.
    <Fact> Public Sub FramePiecesAndButtonsFollowTheClientSize()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ' Every expected rectangle below is derived from this 364 by 236 client size.
                Assert.Equal(New Size(364, 236), skin.ClientSize)
                ' The top-left piece is 12 wide and 29 high, and the header height of 29 sets
                ' where both side edges start.
                Assert.Equal(New Rectangle(0, 0, 12, 29), skin.ImageBox0.Bounds)
                ' The top-right piece is 106 wide, so it starts at 364 - 106 = 258, and the header
                ' between them spans 12 to 258, a width of 246.
                Assert.Equal(New Rectangle(258, 0, 106, 29), skin.ImageBox2.Bounds)
                ' The left edge runs from 29 down to the bottom-left piece at 236 - 19 = 217, so
                ' it is 188 high.
                Assert.Equal(New Rectangle(0, 29, 12, 188), skin.ImageBox3.Bounds)
                Assert.Equal(New Rectangle(0, 217, 12, 19), skin.ImageBox4.Bounds)
                ' The bottom edge starts after the 12-wide corner and stops at 364 - 6 = 358, a
                ' width of 346; it is 6 high, so it sits at 230.
                Assert.Equal(New Rectangle(12, 230, 346, 6), skin.ImageBox5.Bounds)
                ' The bottom-right piece sits at 364 - 6 = 358 and 236 - 12 = 224, and the right
                ' edge above it spans 29 to 224, so it is 195 high.
                Assert.Equal(New Rectangle(358, 224, 6, 12), skin.ImageBox6.Bounds)
                Assert.Equal(New Rectangle(358, 29, 6, 195), skin.ImageBox7.Bounds)
                Assert.Equal(New Rectangle(12, 0, 246, 29), skin.HeaderControl.Bounds)
                ' Buttons are placed from the right: close at 364 - 32 = 332, maximize 19 further
                ' left at 313, restore in the same spot, and minimize 20 further at 293.
                Assert.Equal(New Point(332, 6), skin.PictureBox0.Location)
                Assert.Equal(New Point(313, 6), skin.PictureBox1.Location)
                Assert.Equal(New Point(313, 6), skin.PictureBox2.Location)
                Assert.Equal(New Point(293, 6), skin.PictureBox3.Location)
            End Sub)
    End Sub

    ' Job 6: the form takes the rounded shape, again after a change of size, and hover polling runs.
    <Fact> Public Sub WindowTakesTheRoundedShapeAndStartsHoverPolling()
        ProgramRun.Run("",
            Sub(form)
                ' The hover timer must already be running once the main window shows.
                Assert.True(form.Theme1.TimerTheme.Enabled)
                ' On the top row the shape starts at 288, the width minus 76, and ends at 358, so
                ' the top corners are cut away, while lower down, at y 100, the left edge is
                ' inside.
                Assert.False(ProgramRun.InShape(form.Handle, 287, 0))
                Assert.True(ProgramRun.InShape(form.Handle, 288, 0))
                Assert.True(ProgramRun.InShape(form.Handle, 358, 0))
                Assert.False(ProgramRun.InShape(form.Handle, 359, 0))
                Assert.False(ProgramRun.InShape(form.Handle, 0, 0))
                Assert.True(ProgramRun.InShape(form.Handle, 0, 100))
                ' Setting Width raises Resize, which rebuilds the shape, so the top row now starts
                ' at 500 - 76 = 424 and the right edge reaches 499.
                form.Width = 500
                Assert.True(ProgramRun.InShape(form.Handle, 424, 0))
                Assert.True(ProgramRun.InShape(form.Handle, 499, 100))
            End Sub)
    End Sub

    ' Job 7: the close button shows its pressed image, then closes the form and so ends the program.
    <Fact> Public Sub CloseButtonEndsTheProgram()
        ' The value is read inside the check, because Run disposes the form afterwards; starting
        ' at True makes the assertion fail if the check never runs.
        Dim stillShown As Boolean = True
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ' Down and then up, in the order a click delivers them; the pressed image must
                ' show between the two.
                ProgramRun.Raise(skin.PictureBox0, "OnMouseDown", ProgramRun.Click())
                Assert.Same(skin.PictureBox42.Image, skin.PictureBox0.Image)
                ProgramRun.Raise(skin.PictureBox0, "OnMouseUp", ProgramRun.Click())
                ' If the mouse-up closed the form, Run finds it hidden and does not close it
                ' again.
                stillShown = form.Visible
            End Sub)
        Assert.False(stillShown)
    End Sub

    ' Job 8: the maximize button shows its pressed image, then fills the primary screen.
    <Fact> Public Sub MaximizeButtonFillsThePrimaryScreen()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ProgramRun.Raise(skin.PictureBox1, "OnMouseDown", ProgramRun.Click())
                Assert.Same(skin.PictureBox52.Image, skin.PictureBox1.Image)
                ProgramRun.Raise(skin.PictureBox1, "OnMouseUp", ProgramRun.Click())
                ' The bounds must equal the whole primary screen, and the maximize button gives
                ' way to the restore button in the same spot.
                Assert.Equal(Screen.PrimaryScreen.Bounds, form.Bounds)
                Assert.False(skin.PictureBox1.Visible)
                Assert.True(skin.PictureBox2.Visible)
            End Sub)
    End Sub

    ' Job 9: the restore button shows its pressed image, then brings back the saved bounds.
    <Fact> Public Sub RestoreButtonBringsBackTheSavedBounds()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ' These bounds are saved before maximizing, so the restore can be compared with
                ' them.
                Dim normal = form.Bounds
                ' A mouse-up alone maximizes, with no press; Pump lets the layout follow the new
                ' size, which puts close 32 pixels in from the screen's right edge.
                ProgramRun.Raise(skin.PictureBox1, "OnMouseUp", ProgramRun.Click())
                ProgramRun.Pump()
                Assert.Equal(Screen.PrimaryScreen.Bounds.Width - 32, skin.PictureBox0.Left)
                ProgramRun.Raise(skin.PictureBox2, "OnMouseDown", ProgramRun.Click())
                Assert.Same(skin.PictureBox62.Image, skin.PictureBox2.Image)
                ProgramRun.Raise(skin.PictureBox2, "OnMouseUp", ProgramRun.Click())
                ' The restore must bring back the saved bounds exactly and swap the two buttons
                ' back.
                Assert.Equal(normal, form.Bounds)
                Assert.True(skin.PictureBox1.Visible)
                Assert.False(skin.PictureBox2.Visible)
                ' The reshaped window is painted again, and the skin lays itself out for the size.
                ProgramRun.Pump()
                ' 332 is 364 - 32 again, which shows that the layout ran for the restored width.
                Assert.Equal(332, skin.PictureBox0.Left)
            End Sub)
    End Sub

    ' Job 10: the minimize button shows its pressed image, then asks for the form to be minimized.
    <Fact> Public Sub MinimizeButtonMinimizesTheForm()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ProgramRun.Raise(skin.PictureBox3, "OnMouseDown", ProgramRun.Click())
                Assert.Same(skin.PictureBox72.Image, skin.PictureBox3.Image)
                ' Listening starts before the mouse-up so that the request the click sends is
                ' caught; IconifyRequested ends the listening afterwards.
                ProgramRun.ListenToWindowManagerRequests()
                ProgramRun.Raise(skin.PictureBox3, "OnMouseUp", ProgramRun.Click())
                Assert.True(ProgramRun.IconifyRequested())
            End Sub)
    End Sub

    ' Job 11: a disabled button shows its disabled image, and press, click and hover leave it alone.
    <Fact> Public Sub DisabledButtonsAreLeftAlone()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ' Max changes add 1 and min changes add 10, so a total of 11 means each event
                ' fired exactly once.
                Dim changes As Integer
                AddHandler skin.MaxButtonChange, Sub() changes += 1
                AddHandler skin.MinButtonChange, Sub() changes += 10
                Dim normal = form.Bounds
                ' Listening begins before the buttons are used, so any minimize request sent from
                ' the loop would be seen.
                ProgramRun.ListenToWindowManagerRequests()
                skin.MaxButton = False
                skin.MinButton = False
                Assert.Equal(11, changes)
                ' Each disabled button gets a press, a click, and a hover checked by one timer
                ' tick; none of these may change its image, the bounds or the window state.
                For Each button In {skin.PictureBox1, skin.PictureBox3}
                    ProgramRun.Raise(button, "OnMouseDown", ProgramRun.Click())
                    ProgramRun.Raise(button, "OnMouseUp", ProgramRun.Click())
                    ProgramRun.PointAt(button)
                    ProgramRun.Raise(skin.TimerTheme, "OnTick", EventArgs.Empty)
                Next
                Assert.Same(skin.PictureBox54.Image, skin.PictureBox1.Image)
                Assert.Same(skin.PictureBox74.Image, skin.PictureBox3.Image)
                Assert.Equal(normal, form.Bounds)
                Assert.False(ProgramRun.IconifyRequested())
                ' Enabling the buttons again must bring back their normal images.
                skin.MaxButton = True
                skin.MinButton = True
                Assert.Same(skin.PictureBox51.Image, skin.PictureBox1.Image)
                Assert.Same(skin.PictureBox71.Image, skin.PictureBox3.Image)
            End Sub)
    End Sub

    ' Job 12: the button under the pointer shows its hover image, the others their normal one.
    <Fact> Public Sub ButtonUnderThePointerShowsItsHoverImage()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ' The real pointer is moved and one tick is raised by hand, so the hover check
                ' finds the pointer where it would be on a real tick.
                ProgramRun.PointAt(skin.PictureBox0)
                ProgramRun.Raise(skin.TimerTheme, "OnTick", EventArgs.Empty)
                Assert.Same(skin.PictureBox43.Image, skin.PictureBox0.Image)
                Assert.Same(skin.PictureBox51.Image, skin.PictureBox1.Image)
                Assert.Same(skin.PictureBox61.Image, skin.PictureBox2.Image)
                Assert.Same(skin.PictureBox71.Image, skin.PictureBox3.Image)
                ' Moving to minimize must put close back to its normal image while minimize shows
                ' its hover image.
                ProgramRun.PointAt(skin.PictureBox3)
                ProgramRun.Raise(skin.TimerTheme, "OnTick", EventArgs.Empty)
                Assert.Same(skin.PictureBox41.Image, skin.PictureBox0.Image)
                Assert.Same(skin.PictureBox73.Image, skin.PictureBox3.Image)
            End Sub)
    End Sub

    ' Job 13: each button's tooltip is set on enter and cleared on leave.
    <Fact> Public Sub ButtonsShowTheirTooltips()
        ProgramRun.Run("",
            Sub(form)
                Dim skin = form.Theme1
                ' The expected texts are in the same order as the buttons below.
                Dim tips = {"閉じる", "最大化", "元に戻す(縮小)", "最小化"}
                Dim buttons = {skin.PictureBox0, skin.PictureBox1, skin.PictureBox2, skin.PictureBox3}
                For i = 0 To 3
                    ProgramRun.Raise(buttons(i), "OnMouseEnter", EventArgs.Empty)
                    Assert.Equal(tips(i), skin.ToolTip.GetToolTip(buttons(i)))
                    ' Leaving must clear the text to empty rather than keep the last one.
                    ProgramRun.Raise(buttons(i), "OnMouseLeave", EventArgs.Empty)
                    Assert.Equal("", skin.ToolTip.GetToolTip(buttons(i)))
                Next
            End Sub)
    End Sub

    ' Job 14: the header shows the skin's text, and paints BackImage's image as its background.
    <Fact> Public Sub HeaderShowsTheSkinTextOnItsBackImage()
        ProgramRun.Run("",
            Sub(form)
                Dim header = form.Theme1.HeaderControl
                form.Theme1.Text = "見出し"
                ' The background is cleared first, so the later check passes only if painting sets
                ' it again from BackImage.
                header.BackgroundImage = Nothing
                ' Refresh paints at once, and DoEvents handles anything still queued before the
                ' asserts read the header.
                form.Theme1.Refresh()
                Application.DoEvents()
                Assert.Equal("見出し", header.HeadLabel.Text)
                Assert.Same(header.BackImage.Image, header.BackgroundImage)
            End Sub)
    End Sub

End Class
