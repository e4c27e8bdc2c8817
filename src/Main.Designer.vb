<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.btnLogout = New System.Windows.Forms.Button()
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.btnFAirCam = New System.Windows.Forms.Button()
        Me.lblLimit = New System.Windows.Forms.Label()
        Me.btnChangePassowrd = New System.Windows.Forms.Button()
        Me.btnPasswordShow = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtID
        '
        Me.txtID.BackColor = System.Drawing.Color.White
        Me.txtID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtID.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtID.Location = New System.Drawing.Point(187, 91)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(321, 16)
        Me.txtID.TabIndex = 1
        Me.txtID.TabStop = False
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.Color.White
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPassword.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(186, 134)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtPassword.Size = New System.Drawing.Size(322, 16)
        Me.txtPassword.TabIndex = 2
        Me.txtPassword.TabStop = False
        '
        'btnLogout
        '
        Me.btnLogout.BackColor = System.Drawing.Color.PowderBlue
        Me.btnLogout.BackgroundImage = My.Resources.Resources.logout
        Me.btnLogout.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnLogout.FlatAppearance.BorderSize = 0
        Me.btnLogout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogout.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLogout.Location = New System.Drawing.Point(468, 210)
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Size = New System.Drawing.Size(150, 45)
        Me.btnLogout.TabIndex = 6
        Me.btnLogout.UseVisualStyleBackColor = False
        Me.btnLogout.Visible = False
        '
        'btnLogin
        '
        Me.btnLogin.BackColor = System.Drawing.Color.White
        Me.btnLogin.BackgroundImage = My.Resources.Resources.login
        Me.btnLogin.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnLogin.FlatAppearance.BorderSize = 0
        Me.btnLogin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLogin.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnLogin.Location = New System.Drawing.Point(468, 210)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(150, 45)
        Me.btnLogin.TabIndex = 8
        Me.btnLogin.TabStop = False
        Me.btnLogin.UseVisualStyleBackColor = False
        '
        'btnFAirCam
        '
        Me.btnFAirCam.BackgroundImage = My.Resources.Resources.run
        Me.btnFAirCam.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnFAirCam.Enabled = False
        Me.btnFAirCam.FlatAppearance.BorderSize = 0
        Me.btnFAirCam.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFAirCam.Location = New System.Drawing.Point(393, 272)
        Me.btnFAirCam.Name = "btnFAirCam"
        Me.btnFAirCam.Size = New System.Drawing.Size(225, 45)
        Me.btnFAirCam.TabIndex = 9
        Me.btnFAirCam.TabStop = False
        Me.btnFAirCam.UseVisualStyleBackColor = True
        Me.btnFAirCam.Visible = False
        '
        'lblLimit
        '
        Me.lblLimit.AutoSize = True
        Me.lblLimit.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimit.Location = New System.Drawing.Point(177, 211)
        Me.lblLimit.Name = "lblLimit"
        Me.lblLimit.Size = New System.Drawing.Size(177, 16)
        Me.lblLimit.TabIndex = 10
        Me.lblLimit.Text = "　　　　　　　　　　"
        '
        'btnChangePassowrd
        '
        Me.btnChangePassowrd.FlatAppearance.BorderSize = 0
        Me.btnChangePassowrd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChangePassowrd.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnChangePassowrd.ForeColor = System.Drawing.Color.Blue
        Me.btnChangePassowrd.Location = New System.Drawing.Point(467, 330)
        Me.btnChangePassowrd.Name = "btnChangePassowrd"
        Me.btnChangePassowrd.Size = New System.Drawing.Size(177, 25)
        Me.btnChangePassowrd.TabIndex = 11
        Me.btnChangePassowrd.TabStop = False
        Me.btnChangePassowrd.Text = "パスワード変更はこちら"
        Me.btnChangePassowrd.UseVisualStyleBackColor = True
        Me.btnChangePassowrd.Visible = False
        '
        'btnPasswordShow
        '
        Me.btnPasswordShow.BackgroundImage = My.Resources.Resources.password_show
        Me.btnPasswordShow.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnPasswordShow.FlatAppearance.BorderSize = 0
        Me.btnPasswordShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPasswordShow.Location = New System.Drawing.Point(503, 128)
        Me.btnPasswordShow.Name = "btnPasswordShow"
        Me.btnPasswordShow.Size = New System.Drawing.Size(33, 25)
        Me.btnPasswordShow.TabIndex = 13
        Me.btnPasswordShow.UseVisualStyleBackColor = True
        '
        'Main
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.bg
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(662, 406)
        Me.Controls.Add(Me.btnPasswordShow)
        Me.Controls.Add(Me.btnChangePassowrd)
        Me.Controls.Add(Me.lblLimit)
        Me.Controls.Add(Me.btnFAirCam)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.btnLogout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FAirCAM ログインメニュー"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnLogout As System.Windows.Forms.Button
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents btnFAirCam As System.Windows.Forms.Button
    Friend WithEvents lblLimit As System.Windows.Forms.Label
    Friend WithEvents btnChangePassowrd As Button
    Friend WithEvents btnPasswordShow As Button
End Class
