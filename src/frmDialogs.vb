' Checks the typed password against a fixed string: a match is written under Passwd/Prompt in
' bcd39.ini in the program's folder and sets Run_SW to 0; anything else sets it to 2.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmDialogs
	Inherits System.Windows.Forms.Form
	
#Region "アップグレード ウィザードのサポート コード"
	Private Shared m_vb6FormDefInstance As frmDialogs
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Builds a fresh form whenever the shared one is missing or disposed, so callers get a live
	''' instance.
	''' </summary>
	Public Shared Property DefInstance() As frmDialogs
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmDialogs()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmDialogs)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 
	
	Private Sub OK_cmd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_cmd.Click
		If PwdKey.Text = "46Qy6UK8m7z" Then 
            INI_write.WriteIni("Passwd", "Prompt", "46Qy6UK8m7z", (VB6.GetPath & "\bcd39.ini"))
            INI_write.Run_SW = 0
		Else 
            INI_write.Run_SW = 2
		End If 
		' The form closes on both branches, leaving Run_SW to carry the outcome.
		Me.Close()
	End Sub
End Class
