Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Runs the program as a user starts it, through INI_write.Main, and reaches its controls the way
''' the mouse and the display do.
''' </summary>
Friend Module ProgramRun

    ''' <summary>
    ''' Starts INI_write.Main, types key into the licence dialog and clicks OK, then hands the main
    ''' window to check and closes it if check left it open. Returns whether the licence dialog was
    ''' shown modal.
    ''' </summary>
    Function Run(ByVal key As String, ByVal check As Action(Of frmMain)) As Boolean
        Dim dialogShownModal As Boolean
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                If frmDialogs.DefInstance.Visible Then
                    dialogShownModal = frmDialogs.DefInstance.Modal
                    frmDialogs.DefInstance.PwdKey.Text = key
                    frmDialogs.DefInstance.OK_cmd.PerformClick()
                ElseIf frmMain.DefInstance.Visible Then
                    timer.Stop()
                    Try
                        check(frmMain.DefInstance)
                    Catch ex As Exception
                        failure = ExceptionDispatchInfo.Capture(ex)
                    End Try
                    If frmMain.DefInstance.Visible Then frmMain.DefInstance.Close()
                End If
            End Sub
        timer.Start()
        INI_write.Main()
        timer.Dispose()
        ' The next run starts with fresh windows.
        frmMain.DefInstance.Dispose()
        frmDialogs.DefInstance.Dispose()
        If failure IsNot Nothing Then failure.Throw()
        Return dialogShownModal
    End Function

    ''' <summary>Calls a control's protected On... method, as the mouse or the timer does.</summary>
    Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {args})
    End Sub

    ''' <summary>Lets the program handle what the display sent it for a moment.</summary>
    Sub Pump()
        For i = 1 To 10
            Threading.Thread.Sleep(20)
            Application.DoEvents()
        Next
    End Sub

    Function Click() As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
    End Function

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
    Private Declare Function XWarpPointer Lib "libX11.so.6" (ByVal display As IntPtr, ByVal source As IntPtr, ByVal destination As IntPtr, ByVal sourceX As Integer, ByVal sourceY As Integer, ByVal sourceWidth As Integer, ByVal sourceHeight As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
    Private Declare Function XSync Lib "libX11.so.6" (ByVal display As IntPtr, ByVal discard As Integer) As Integer
    Private ReadOnly Display As IntPtr = XOpenDisplay(IntPtr.Zero)

    ''' <summary>Moves the pointer over the middle of control.</summary>
    Sub PointAt(ByVal control As Control)
        Dim point = control.PointToScreen(New Drawing.Point(control.Width \ 2, control.Height \ 2))
        XWarpPointer(Display, IntPtr.Zero, XDefaultRootWindow(Display), 0, 0, 0, 0, point.X, point.Y)
        XSync(Display, 0)
    End Sub

    Private Declare Function XSelectInput Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal mask As IntPtr) As Integer
    Private Declare Function XPending Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
    Private Declare Function XNextEvent Lib "libX11.so.6" (ByVal display As IntPtr, ByVal xEvent As IntPtr) As Integer
    Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Integer) As IntPtr

    ''' <summary>
    ''' From now on, hears the requests that programs send to the window manager (Xvfb runs none).
    ''' </summary>
    Sub ListenToWindowManagerRequests()
        XSelectInput(Display, XDefaultRootWindow(Display), New IntPtr(&H80000)) ' SubstructureNotifyMask
        XSync(Display, 1)
    End Sub

    ''' <summary>Whether a window was asked to be iconified (minimized) since the listening began.</summary>
    Function IconifyRequested() As Boolean
        Dim changeState = XInternAtom(Display, "WM_CHANGE_STATE", 0)
        Dim xEvent = Marshal.AllocHGlobal(192)
        Application.DoEvents() ' sends what the program asked for
        XSync(Display, 0)
        IconifyRequested = False
        While XPending(Display) > 0
            XNextEvent(Display, xEvent)
            ' A ClientMessage (33) of type WM_CHANGE_STATE asking for IconicState (3).
            If Marshal.ReadInt32(xEvent) = 33 AndAlso Marshal.ReadIntPtr(xEvent, 40) = changeState AndAlso Marshal.ReadInt64(xEvent, 56) = 3 Then IconifyRequested = True
        End While
        XSelectInput(Display, XDefaultRootWindow(Display), IntPtr.Zero)
        Marshal.FreeHGlobal(xEvent)
    End Function

    Private Declare Function XShapeGetRectangles Lib "libXext.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal kind As Integer, ByRef count As Integer, ByRef ordering As Integer) As IntPtr

    ''' <summary>Whether the point x, y of the window lies inside the window's bounding shape.</summary>
    Function InShape(ByVal window As IntPtr, ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim count, ordering As Integer
        Dim rectangles = XShapeGetRectangles(Display, window, 0, count, ordering)
        For i = 0 To count - 1
            Dim left = Marshal.ReadInt16(rectangles, i * 8), top = Marshal.ReadInt16(rectangles, i * 8 + 2)
            Dim width = Marshal.ReadInt16(rectangles, i * 8 + 4), height = Marshal.ReadInt16(rectangles, i * 8 + 6)
            If x >= left AndAlso x < left + width AndAlso y >= top AndAlso y < top + height Then Return True
        Next
        Return False
    End Function

End Module
