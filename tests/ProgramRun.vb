Imports System.Reflection
Imports System.Runtime.ExceptionServices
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

End Module
