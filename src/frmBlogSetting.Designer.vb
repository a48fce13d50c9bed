<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBlogSetting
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
        Me.lblServ = New System.Windows.Forms.Label()
        Me.cmbServ = New System.Windows.Forms.ComboBox()
        Me.lblSlot = New System.Windows.Forms.Label()
        Me.cmbSlot = New System.Windows.Forms.ComboBox()
        Me.lblId = New System.Windows.Forms.Label()
        Me.txtId = New System.Windows.Forms.TextBox()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblPass = New System.Windows.Forms.Label()
        Me.txtPass = New System.Windows.Forms.TextBox()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblServ
        '
        Me.lblServ.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblServ.Location = New System.Drawing.Point(12, 15)
        Me.lblServ.Name = "lblServ"
        Me.lblServ.Size = New System.Drawing.Size(110, 20)
        Me.lblServ.TabIndex = 0
        Me.lblServ.Text = "ブログ"
        '
        'cmbServ
        '
        Me.cmbServ.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbServ.Location = New System.Drawing.Point(128, 12)
        Me.cmbServ.Name = "cmbServ"
        Me.cmbServ.Size = New System.Drawing.Size(260, 24)
        Me.cmbServ.TabIndex = 1
        Me.cmbServ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblSlot
        '
        Me.lblSlot.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSlot.Location = New System.Drawing.Point(12, 45)
        Me.lblSlot.Name = "lblSlot"
        Me.lblSlot.Size = New System.Drawing.Size(110, 20)
        Me.lblSlot.TabIndex = 2
        Me.lblSlot.Text = "アカウント"
        '
        'cmbSlot
        '
        Me.cmbSlot.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSlot.Location = New System.Drawing.Point(128, 42)
        Me.cmbSlot.Name = "cmbSlot"
        Me.cmbSlot.Size = New System.Drawing.Size(80, 24)
        Me.cmbSlot.TabIndex = 3
        Me.cmbSlot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblId
        '
        Me.lblId.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblId.Location = New System.Drawing.Point(12, 75)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(110, 20)
        Me.lblId.TabIndex = 4
        Me.lblId.Text = "ブログID"
        '
        'txtId
        '
        Me.txtId.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtId.Location = New System.Drawing.Point(128, 72)
        Me.txtId.Name = "txtId"
        Me.txtId.Size = New System.Drawing.Size(260, 23)
        Me.txtId.TabIndex = 5
        Me.txtId.Text = ""
        '
        'lblUser
        '
        Me.lblUser.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUser.Location = New System.Drawing.Point(12, 105)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(110, 20)
        Me.lblUser.TabIndex = 6
        Me.lblUser.Text = "ユーザー名"
        '
        'txtUser
        '
        Me.txtUser.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUser.Location = New System.Drawing.Point(128, 102)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(260, 23)
        Me.txtUser.TabIndex = 7
        Me.txtUser.Text = ""
        '
        'lblPass
        '
        Me.lblPass.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPass.Location = New System.Drawing.Point(12, 135)
        Me.lblPass.Name = "lblPass"
        Me.lblPass.Size = New System.Drawing.Size(110, 20)
        Me.lblPass.TabIndex = 8
        Me.lblPass.Text = "パスワード"
        '
        'txtPass
        '
        Me.txtPass.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPass.Location = New System.Drawing.Point(128, 132)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.Size = New System.Drawing.Size(260, 23)
        Me.txtPass.TabIndex = 9
        Me.txtPass.Text = ""
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        '
        'btnCheck
        '
        Me.btnCheck.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCheck.Location = New System.Drawing.Point(12, 190)
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.Size = New System.Drawing.Size(120, 44)
        Me.btnCheck.TabIndex = 10
        Me.btnCheck.Text = "認証チェック"
        '
        'btnSave
        '
        Me.btnSave.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSave.Location = New System.Drawing.Point(150, 190)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(114, 44)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "保存"
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(274, 190)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(114, 44)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "閉じる"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmBlogSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 250)
        Me.Controls.Add(Me.lblServ)
        Me.Controls.Add(Me.cmbServ)
        Me.Controls.Add(Me.lblSlot)
        Me.Controls.Add(Me.cmbSlot)
        Me.Controls.Add(Me.lblId)
        Me.Controls.Add(Me.txtId)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.lblPass)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.btnCheck)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.CancelButton = Me.btnClose
        Me.Name = "frmBlogSetting"
        Me.Text = "認証設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblServ As System.Windows.Forms.Label
    Friend WithEvents cmbServ As System.Windows.Forms.ComboBox
    Friend WithEvents lblSlot As System.Windows.Forms.Label
    Friend WithEvents cmbSlot As System.Windows.Forms.ComboBox
    Friend WithEvents lblId As System.Windows.Forms.Label
    Friend WithEvents txtId As System.Windows.Forms.TextBox
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents lblPass As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents btnCheck As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
