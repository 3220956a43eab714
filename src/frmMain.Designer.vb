Option Strict Off
Option Explicit On
Partial Class frmMain
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'スタートアップ フォームについては、最初に作成されたインスタンスが既定インスタンスになります。
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents List_cmd As System.Windows.Forms.Button
	Public WithEvents Theme1 As Project1.Theme
	
	'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタは使用しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.List_cmd = New System.Windows.Forms.Button
		Me.Theme1 = New Project1.Theme
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.ClientSize = New System.Drawing.Size(364, 236)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Project1"
		Me.Name = "frmMain"
		Me.List_cmd.Text = "一 覧"
		Me.List_cmd.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.List_cmd.Size = New System.Drawing.Size(106, 41)
		Me.List_cmd.Location = New System.Drawing.Point(129, 110)
		Me.List_cmd.TabIndex = 0
		Me.List_cmd.BackColor = System.Drawing.SystemColors.Control
		Me.List_cmd.Name = "List_cmd"
		Me.Theme1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Theme1.TabIndex = 1
		Me.Theme1.Name = "Theme1"
		Me.Controls.Add(List_cmd)
		Me.Controls.Add(Theme1)
	End Sub
#End Region 
End Class
