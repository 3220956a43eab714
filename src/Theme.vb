' Gives a host form a custom skinned frame and caption bar. The control lays out border images and
' caption buttons around its client area, cuts the host window to a rounded outline with a GDI
' region, and drives close, maximize, restore and minimize from picture-box clicks. SetFramePos
' recomputes the layout on every Load and Paint, while the host calls SethWndRgn with its form,
' which also enables the hover timer. TimerTheme polls the cursor to swap button images between
' normal and hover, and MouseDown turns it off so the pressed image is not overwritten. MaxButton
' and MinButton gate the maximize and minimize buttons and their images, and SetMaxRes with the
' saved bounds links the maximize and restore buttons.
Option Strict Off
Option Explicit On
Public Class Theme

    '.NET Control 作成支援ツールでは次の Public 宣言が必要です。
    Public Event MaxButtonChange()
    Public Event MinButtonChange()

    Private Sub Theme_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Any repaint re-applies the layout and copies the current Text into the header label.
        Call SetFramePos()
    End Sub

    Private Sub Theme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetFramePos()
    End Sub

    ''' <summary>
    ''' Places the frame pieces as a nine-slice border: ImageBox0, 2, 4 and 6 sit in the corners,
    ''' ImageBox3 and ImageBox7 stretch down the left and right edges between them, ImageBox5
    ''' stretches along the bottom, and HeaderControl fills the top between the two top corners.
    ''' Each stretched length is the client size minus the two corner pieces it sits between.
    ''' </summary>
    Private Sub SetFramePos()

        Dim iWidth As Integer = Me.ClientRectangle.Width
        Dim iHeight As Integer = Me.ClientRectangle.Height

        Me.ImageBox0.Left = 0
        Me.ImageBox0.Top = 0
        Me.ImageBox2.Left = iWidth - Me.ImageBox2.Width                                     '幅-すそ幅
        Me.ImageBox2.Top = 0                                                                '上-0

        Me.ImageBox3.Left = 0
        Me.ImageBox3.Top = Me.ImageBox0.Height
        Me.ImageBox3.Height = iHeight - Me.ImageBox4.Height - Me.ImageBox0.Height           '高さ-すそ幅
        Me.ImageBox4.Left = 0
        Me.ImageBox4.Top = iHeight - Me.ImageBox4.Height               '上-高さ-すそ幅
        Me.ImageBox5.Left = Me.ImageBox4.Width
        Me.ImageBox5.Top = iHeight - Me.ImageBox5.Height             '上-すそ幅
        Me.ImageBox5.Width = iWidth - Me.ImageBox4.Width - Me.ImageBox6.Width
        Me.ImageBox6.Left = iWidth - Me.ImageBox6.Width                 '幅-すそ幅
        Me.ImageBox6.Top = iHeight - Me.ImageBox6.Height             '上-すそ幅

        Me.ImageBox7.Left = iWidth - Me.ImageBox7.Width                                     '幅-すそ幅
        Me.ImageBox7.Top = Me.ImageBox2.Height                              '上-高さ-すそ幅
        Me.ImageBox7.Height = iHeight - Me.ImageBox2.Height - Me.ImageBox6.Height        '高さ-すそ幅

        Me.HeaderControl.Top = 0
        Me.HeaderControl.Left = Me.ImageBox0.Width
        ' For a client width of 400 with 10-pixel top corners, the header starts at x 10 and is
        ' 380 wide, meeting ImageBox2 at x 390.
        Me.HeaderControl.Width = iWidth - Me.ImageBox0.Width - Me.ImageBox2.Width
        Me.HeaderControl.HeadLabel.Width = Me.HeaderControl.Width
        Me.HeaderControl.HeadLabel.Text = Me.Text

        ' Caption buttons use fixed offsets from the right edge, all at y 6: close at width-32,
        ' maximize and restore share width-51 and are told apart only by Visible, and minimize
        ' sits at width-71.
        Me.PictureBox0.Left = iWidth - 32
        Me.PictureBox0.Top = 6
        Me.PictureBox1.Left = iWidth - 51
        Me.PictureBox1.Top = 6
        Me.PictureBox2.Left = iWidth - 51
        Me.PictureBox2.Top = 6
        Me.PictureBox3.Left = iWidth - 71
        Me.PictureBox3.Top = 6

    End Sub


    ''' <summary>
    ''' Width and height are read once, so this must be called again after the window changes size.
    ''' The region, built from the size of the form that is passed in, goes to that form.
    ''' </summary>
    Public Sub SethWndRgn(ByRef setFrm As System.Windows.Forms.Form)

        ' Region handles are held as 32-bit Integers to match the Declare signatures below.
        Dim hrgn1, hrgn2 As Integer
        Dim y As Integer
        Dim length, hight As Integer

        'ウィンドウ幅と高さの取得
        length = setFrm.Width
        hight = setFrm.Height

        ' The outline is built one pixel row at a time. Each CreateRectRgn is a strip one pixel
        ' high, ORed into hrgn1 (combine mode 2 is RGN_OR) and then deleted, since CombineRgn
        ' writes the union into the destination and leaves the source owned by the caller. Rows 0
        ' and 1 cover only a strip at the right end of the top edge; with a 400-wide form, row 0
        ' runs from x 324 to 395.
        hrgn1 = CreateRectRgn(length - 76, 0, length - 5, 1)
        hrgn2 = CreateRectRgn(length - 78, 1, length - 3, 2)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        ' Rows 2 to 8 widen step by step, with the left inset shrinking from 6 to 0 and the right
        ' from 2 to 0, which rounds the top-left corner more than the top-right.
        hrgn2 = CreateRectRgn(6, 2, length - 2, 3)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(4, 3, length - 1, 4)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(3, 4, length - 1, 5)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(2, 5, length, 6)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(1, 6, length, 7)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(1, 7, length, 8)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        ' This row's handle stays alive until the loop below deletes it at the top of its first
        ' pass, or, if the loop does not run, until the delete that follows the loop.
        hrgn2 = CreateRectRgn(0, 8, length, 9)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)

        ' Full-width rows run from y 9 through hight-15 inclusive; for a 300-high form that is
        ' rows 9 to 285. If hight is under 24, the loop body never runs.
        For y = 9 To hight - 15
            DeleteObject(hrgn2)
            hrgn2 = CreateRectRgn(0, y, length, y + 1)
            Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        Next y

        'ウィンドウ下部分を作成
        DeleteObject(hrgn2)
        ' Bottom rows from hight-14 to hight-1 step the left edge in from 1 to 11. The right edge
        ' stays flush until hight-5 and then loses only 1 to 4 pixels over the last five rows, so
        ' the bottom-left corner is cut deeper and longer than the bottom-right.
        hrgn2 = CreateRectRgn(1, hight - 14, length, hight - 13)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(2, hight - 13, length, hight - 12)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(3, hight - 12, length, hight - 11)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(4, hight - 11, length, hight - 10)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(5, hight - 10, length, hight - 9)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(6, hight - 9, length, hight - 8)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(6, hight - 8, length, hight - 7)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(6, hight - 7, length, hight - 6)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(6, hight - 6, length, hight - 5)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(7, hight - 5, length - 1, hight - 4)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        '角丸みを付けるウィンドウ右下隅座標取得
        hrgn2 = CreateRectRgn(8, hight - 4, length - 1, hight - 3)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(9, hight - 3, length - 2, hight - 2)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(10, hight - 2, length - 3, hight - 1)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        hrgn2 = CreateRectRgn(11, hight - 1, length - 4, hight)
        Call CombineRgn(hrgn1, hrgn1, hrgn2, 2)
        DeleteObject(hrgn2)

        ' Once the window has taken the region, the system owns it; it is deleted only when not taken.
        If SetWindowRgn(setFrm.Handle.ToInt32, hrgn1, True) = 0 Then DeleteObject(hrgn1)

        ' Enabling the hover timer here starts the cursor polling in TimerTheme_Tick once the
        ' frame shape has been set.
        Me.TimerTheme.Enabled = True

    End Sub

    ''' <summary>
    ''' Defaults to True, so the maximize button is active until the host sets MaxButton to False.
    ''' </summary>
    Private m_MaxButton As Boolean = True
    Public Property MaxButton() As Boolean
        Get
            MaxButton = m_MaxButton
        End Get
        Set(ByVal Value As Boolean)
            ' False shows PictureBox54's image in the maximize slot. MouseDown, MouseUp and the
            ' timer all skip PictureBox1 while this is False, so that image stays until the
            ' property is set True again.
            m_MaxButton = Value
            If m_MaxButton = False Then
                Me.PictureBox1.Image = Me.PictureBox54.Image
            Else
                Me.PictureBox1.Image = Me.PictureBox51.Image
            End If
            RaiseEvent MaxButtonChange()
        End Set
    End Property

    Private m_MinButton As Boolean = True
    Public Property MinButton() As Boolean
        Get
            MinButton = m_MinButton
        End Get
        Set(ByVal Value As Boolean)
            ' Follows the same pattern for minimize: PictureBox74's image while disabled and
            ' PictureBox71's when enabled. The press, release and hover handling all skip
            ' PictureBox3 while False.
            m_MinButton = Value
            If m_MinButton = False Then
                Me.PictureBox3.Image = Me.PictureBox74.Image
            Else
                Me.PictureBox3.Image = Me.PictureBox71.Image
            End If
            RaiseEvent MinButtonChange()
        End Set
    End Property

    ''' <summary>
    ''' Holds the form's bounds from before maximizing, saved by the maximize release and reused by
    ''' the restore release; they hold meaningful values only while SetMaxRes is True.
    ''' </summary>
    Private hWidth, hTop, hLeft, hHeight As Integer
    ''' <summary>
    ''' True while this control has the form maximized; it keeps repeated maximize or restore clicks
    ''' from saving or restoring bounds twice.
    ''' </summary>
    Private SetMaxRes As Boolean

    Private Sub PictureBox0_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox0.MouseDown
        ' Stopping the timer keeps its next tick from replacing the pressed image with a hover or
        ' normal one.
        Me.TimerTheme.Enabled = False
        Me.PictureBox0.Image = Me.PictureBox42.Image
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If m_MaxButton = True Then
            Me.TimerTheme.Enabled = False
            Me.PictureBox1.Image = Me.PictureBox52.Image
        End If
    End Sub

    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        Me.TimerTheme.Enabled = False
        Me.PictureBox2.Image = Me.PictureBox62.Image
    End Sub

    Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseDown
        If m_MinButton = True Then
            Me.TimerTheme.Enabled = False
            Me.PictureBox3.Image = Me.PictureBox72.Image
        End If
    End Sub

    Private Sub PictureBox0_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox0.MouseUp
        Me.TimerTheme.Enabled = True
        Timeout(0.1)
        Me.FindForm.Close()
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If m_MaxButton = True Then
            Me.TimerTheme.Enabled = True
            Dim setFrm As System.Windows.Forms.Form

            Timeout(0.1)
            setFrm = Me.FindForm
            ' Bounds are saved only on the first maximize, because a second save would overwrite
            ' the normal bounds with the full-screen ones and restore could never return to them.
            If Me.SetMaxRes = False Then
                Me.SetMaxRes = True
                hTop = setFrm.Top  '通常時の位置,大きさを記憶
                hLeft = setFrm.Left
                hWidth = setFrm.Width
                hHeight = setFrm.Height

                Me.PictureBox1.Visible = False
                Me.PictureBox2.Visible = True
                ' Maximizing sizes the form to the whole primary screen at 0,0 instead of setting
                ' WindowState, so returning to normal size depends on the saved bounds.
                setFrm.SetBounds(0, 0, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)  'ウィンドウを最大化
            End If
            setFrm = Nothing
        End If
    End Sub

    Private Sub PictureBox2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseUp
        Me.TimerTheme.Enabled = True
        Dim setFrm As System.Windows.Forms.Form

        Timeout(0.1)
        setFrm = Me.FindForm
        If Me.SetMaxRes = True Then
            Me.SetMaxRes = False
            Me.PictureBox1.Visible = True
            Me.PictureBox2.Visible = False
            ' Puts back the exact position and size recorded before maximizing, after swapping the
            ' restore button back to maximize.
            setFrm.SetBounds(hLeft, hTop, hWidth, hHeight)
        End If
        setFrm = Nothing
    End Sub

    Private Sub PictureBox3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseUp
        If m_MinButton = True Then
            Me.TimerTheme.Enabled = True
            Timeout(0.1)
            ' Minimizing goes through WindowState on the form that FindForm returns, which is the
            ' form this control sits on.
            Me.FindForm.WindowState = System.Windows.Forms.FormWindowState.Minimized
        End If
    End Sub


    ''' <summary>
    ''' Matches the field layout of the Win32 POINT structure, two 32-bit integers, so GetCursorPos
    ''' can fill it by reference.
    ''' </summary>
    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure

    Private Declare Function CreateRectRgn _
        Lib "gdi32" (ByVal X1 As Integer, _
        ByVal Y1 As Integer, _
        ByVal X2 As Integer, _
        ByVal Y2 As Integer) As Integer

    Private Declare Function CombineRgn _
        Lib "gdi32" (ByVal hDestRgn As Integer, _
        ByVal hSrcRgn1 As Integer, _
        ByVal hSrcRgn2 As Integer, _
        ByVal nCombineMode As Integer) As Integer

    Private Declare Function SetWindowRgn _
        Lib "user32" (ByVal hWnd As Integer, _
        ByVal hRgn As Integer, _
        ByVal bRedraw As Boolean) As Integer

    Private Declare Function WindowFromPoint _
        Lib "user32" (ByVal xPoint As Integer, _
        ByVal yPoint As Integer) As Integer

    Private Declare Function GetCursorPos _
        Lib "user32" (ByRef lpPoint As POINTAPI) As Integer

    Private Declare Function SetWindowPos Lib "user32" _
        (ByVal hWnd As Integer, _
        ByVal hWndInsertAfter As Integer, _
        ByVal x As Integer, _
        ByVal y As Integer, _
        ByVal cx As Integer, _
        ByVal cy As Integer, _
        ByVal wFlags As Integer) As Integer

    Private Declare Function DeleteObject _
        Lib "gdi32" (ByVal hObject As Integer) As Integer

    Public Function Timeout(ByRef Interval As Single)
        Me.TimerTheme.Enabled = False
    End Function

    ''' <summary>
    ''' Polls the cursor on each tick. WindowFromPoint gives the window under the screen point, and
    ''' comparing it to each button's handle picks the hover image (PictureBox43, 53, 63, 73) or the
    ''' normal one (41, 51, 61, 71). Hidden buttons never match, so they fall back to the normal
    ''' image.
    ''' </summary>
    Private Sub TimerTheme_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTheme.Tick
        Dim ptapi As POINTAPI
        GetCursorPos(ptapi)

        If WindowFromPoint(ptapi.x, ptapi.y) = Me.PictureBox0.Handle.ToInt32 Then
            Me.PictureBox0.Image = Me.PictureBox43.Image
        Else
            Me.PictureBox0.Image = Me.PictureBox41.Image
        End If
        ' The maximize and minimize checks sit inside the enabled test, so a disabled button keeps
        ' the image its property setter chose.
        If m_MaxButton = True Then
            If WindowFromPoint(ptapi.x, ptapi.y) = Me.PictureBox1.Handle.ToInt32 Then 'ボタンマウスカーソルオーバー
                Me.PictureBox1.Image = Me.PictureBox53.Image
            Else
                Me.PictureBox1.Image = Me.PictureBox51.Image
            End If
        End If
        If WindowFromPoint(ptapi.x, ptapi.y) = Me.PictureBox2.Handle.ToInt32 Then
            Me.PictureBox2.Image = Me.PictureBox63.Image
        Else
            Me.PictureBox2.Image = Me.PictureBox61.Image
        End If
        If m_MinButton = True Then
            If WindowFromPoint(ptapi.x, ptapi.y) = Me.PictureBox3.Handle.ToInt32 Then
                Me.PictureBox3.Image = Me.PictureBox73.Image
            Else
                Me.PictureBox3.Image = Me.PictureBox71.Image
            End If
        End If

    End Sub

#Region "ToolTip"

    ''' <summary>
    ''' Each button sets its tooltip text on enter and clears all tooltips on leave, so at most one
    ''' caption tip is registered at a time.
    ''' </summary>
    Private Sub PictureBox0_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox0.MouseEnter
        ToolTip.SetToolTip(Me.PictureBox0, "閉じる")
    End Sub

    Private Sub PictureBox0_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox0.MouseLeave
        ToolTip.RemoveAll()
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        ToolTip.SetToolTip(Me.PictureBox1, "最大化")
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        ToolTip.RemoveAll()
    End Sub

    Private Sub PictureBox2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseEnter
        ToolTip.SetToolTip(Me.PictureBox2, "元に戻す(縮小)")
    End Sub


    Private Sub PictureBox2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseLeave
        ToolTip.RemoveAll()
    End Sub

    Private Sub PictureBox3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseEnter
        ToolTip.SetToolTip(Me.PictureBox3, "最小化")
    End Sub

    Private Sub PictureBox3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox3.MouseLeave
        ToolTip.RemoveAll()
    End Sub

#End Region

End Class
