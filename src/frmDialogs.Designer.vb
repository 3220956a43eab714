Option Strict Off
Option Explicit On
Partial Class frmDialogs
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents PwdKey As System.Windows.Forms.TextBox
	Public WithEvents OK_cmd As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	
	'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタは使用しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDialogs))
		Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ToolTip1.Active = True
		Me.PwdKey = New System.Windows.Forms.TextBox
		Me.OK_cmd = New System.Windows.Forms.Button
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.ControlBox = False
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.ClientSize = New System.Drawing.Size(411, 227)
		Me.Location = New System.Drawing.Point(0, 0)
		Me.ForeColor = System.Drawing.Color.Blue
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.Enabled = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmDialogs"
		Me.PwdKey.AutoSize = False
		Me.PwdKey.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.PwdKey.Size = New System.Drawing.Size(177, 25)
		Me.PwdKey.ImeMode = System.Windows.Forms.ImeMode.Off
		Me.PwdKey.Location = New System.Drawing.Point(176, 108)
		Me.PwdKey.TabIndex = 0
		Me.PwdKey.AcceptsReturn = True
		Me.PwdKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.PwdKey.BackColor = System.Drawing.SystemColors.Window
		Me.PwdKey.CausesValidation = True
		Me.PwdKey.Enabled = True
		Me.PwdKey.ForeColor = System.Drawing.SystemColors.WindowText
		Me.PwdKey.HideSelection = True
		Me.PwdKey.ReadOnly = False
		Me.PwdKey.Maxlength = 0
		Me.PwdKey.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.PwdKey.MultiLine = False
		Me.PwdKey.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.PwdKey.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.PwdKey.TabStop = True
		Me.PwdKey.Visible = True
		Me.PwdKey.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.PwdKey.Name = "PwdKey"
		Me.OK_cmd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.OK_cmd.Text = "完 了"
		Me.OK_cmd.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.OK_cmd.Size = New System.Drawing.Size(106, 41)
		Me.OK_cmd.Location = New System.Drawing.Point(140, 156)
		Me.OK_cmd.TabIndex = 1
		Me.OK_cmd.BackColor = System.Drawing.SystemColors.Control
		Me.OK_cmd.CausesValidation = True
		Me.OK_cmd.Enabled = True
		Me.OK_cmd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OK_cmd.Cursor = System.Windows.Forms.Cursors.Default
		Me.OK_cmd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OK_cmd.TabStop = True
		Me.OK_cmd.Name = "OK_cmd"
		Me.Label2.Text = "　料金を御支払して頂くと、本プログラムのソースコードを見ることが出来ます。御自由に変更されて構い" & _
		"ません。"
		Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.Blue
		Me.Label2.Size = New System.Drawing.Size(325, 65)
		Me.Label2.Location = New System.Drawing.Point(36, 28)
		Me.Label2.TabIndex = 3
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Enabled = True
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.UseMnemonic = True
		Me.Label2.Visible = True
		Me.Label2.AutoSize = False
		Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Label2.Name = "Label2"
		Me.Label1.Text = "ライセンスキー　："
		Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.Red
		Me.Label1.Size = New System.Drawing.Size(129, 25)
		Me.Label1.Location = New System.Drawing.Point(52, 112)
		Me.Label1.TabIndex = 2
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Enabled = True
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.UseMnemonic = True
		Me.Label1.Visible = True
		Me.Label1.AutoSize = False
		Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Label1.Name = "Label1"
		Me.Controls.Add(PwdKey)
		Me.Controls.Add(OK_cmd)
		Me.Controls.Add(Label2)
		Me.Controls.Add(Label1)
	End Sub
#End Region 
End Class
