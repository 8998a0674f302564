<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHttpLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHttpLogin))
        Me.ChkRemember = New System.Windows.Forms.CheckBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnLogin = New System.Windows.Forms.Button
        Me.txtPin = New System.Windows.Forms.TextBox
        Me.txtMobileno = New System.Windows.Forms.TextBox
        Me.lblPin = New System.Windows.Forms.Label
        Me.lblMobileNo = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbserver1 = New System.Windows.Forms.RadioButton
        Me.rbserver2 = New System.Windows.Forms.RadioButton
        Me.rbrgrid = New System.Windows.Forms.RadioButton
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkRemember
        '
        Me.ChkRemember.AutoSize = True
        Me.ChkRemember.BackColor = System.Drawing.Color.Transparent
        Me.ChkRemember.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkRemember.Location = New System.Drawing.Point(232, 163)
        Me.ChkRemember.Name = "ChkRemember"
        Me.ChkRemember.Size = New System.Drawing.Size(95, 20)
        Me.ChkRemember.TabIndex = 2
        Me.ChkRemember.Text = "Remember"
        Me.ChkRemember.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.Black
        Me.btnClose.Location = New System.Drawing.Point(321, 198)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(77, 29)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnLogin
        '
        Me.btnLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogin.ForeColor = System.Drawing.Color.Black
        Me.btnLogin.Location = New System.Drawing.Point(222, 198)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(77, 29)
        Me.btnLogin.TabIndex = 3
        Me.btnLogin.Text = "Login"
        Me.btnLogin.UseVisualStyleBackColor = True
        '
        'txtPin
        '
        Me.txtPin.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPin.Location = New System.Drawing.Point(232, 131)
        Me.txtPin.Name = "txtPin"
        Me.txtPin.Size = New System.Drawing.Size(167, 26)
        Me.txtPin.TabIndex = 1
        Me.txtPin.UseSystemPasswordChar = True
        '
        'txtMobileno
        '
        Me.txtMobileno.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMobileno.Location = New System.Drawing.Point(232, 79)
        Me.txtMobileno.Name = "txtMobileno"
        Me.txtMobileno.Size = New System.Drawing.Size(167, 26)
        Me.txtMobileno.TabIndex = 0
        '
        'lblPin
        '
        Me.lblPin.AutoSize = True
        Me.lblPin.BackColor = System.Drawing.Color.Transparent
        Me.lblPin.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPin.ForeColor = System.Drawing.Color.White
        Me.lblPin.Location = New System.Drawing.Point(228, 108)
        Me.lblPin.Name = "lblPin"
        Me.lblPin.Size = New System.Drawing.Size(59, 20)
        Me.lblPin.TabIndex = 11
        Me.lblPin.Text = "PIN No"
        '
        'lblMobileNo
        '
        Me.lblMobileNo.AutoSize = True
        Me.lblMobileNo.BackColor = System.Drawing.Color.Transparent
        Me.lblMobileNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMobileNo.ForeColor = System.Drawing.Color.White
        Me.lblMobileNo.Location = New System.Drawing.Point(228, 56)
        Me.lblMobileNo.Name = "lblMobileNo"
        Me.lblMobileNo.Size = New System.Drawing.Size(83, 20)
        Me.lblMobileNo.TabIndex = 10
        Me.lblMobileNo.Text = "Mobile No "
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Login
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(206, 206)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 43
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbrgrid)
        Me.GroupBox1.Controls.Add(Me.rbserver2)
        Me.GroupBox1.Controls.Add(Me.rbserver1)
        Me.GroupBox1.Location = New System.Drawing.Point(232, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(317, 45)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        '
        'rbserver1
        '
        Me.rbserver1.AutoSize = True
        Me.rbserver1.Checked = True
        Me.rbserver1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbserver1.Location = New System.Drawing.Point(8, 16)
        Me.rbserver1.Name = "rbserver1"
        Me.rbserver1.Size = New System.Drawing.Size(73, 20)
        Me.rbserver1.TabIndex = 0
        Me.rbserver1.TabStop = True
        Me.rbserver1.Text = "Server1"
        Me.rbserver1.UseVisualStyleBackColor = True
        '
        'rbserver2
        '
        Me.rbserver2.AutoSize = True
        Me.rbserver2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbserver2.Location = New System.Drawing.Point(103, 16)
        Me.rbserver2.Name = "rbserver2"
        Me.rbserver2.Size = New System.Drawing.Size(73, 20)
        Me.rbserver2.TabIndex = 1
        Me.rbserver2.Text = "Server2"
        Me.rbserver2.UseVisualStyleBackColor = True
        '
        'rbrgrid
        '
        Me.rbrgrid.AutoSize = True
        Me.rbrgrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbrgrid.Location = New System.Drawing.Point(197, 16)
        Me.rbrgrid.Name = "rbrgrid"
        Me.rbrgrid.Size = New System.Drawing.Size(111, 20)
        Me.rbrgrid.TabIndex = 2
        Me.rbrgrid.Text = "RechargeGrid"
        Me.rbrgrid.UseVisualStyleBackColor = True
        '
        'frmHttpLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSkyBlue
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(561, 238)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ChkRemember)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.lblMobileNo)
        Me.Controls.Add(Me.txtPin)
        Me.Controls.Add(Me.lblPin)
        Me.Controls.Add(Me.txtMobileno)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHttpLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Local Recharge Point : Login"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPin As System.Windows.Forms.TextBox
    Friend WithEvents txtMobileno As System.Windows.Forms.TextBox
    Friend WithEvents lblPin As System.Windows.Forms.Label
    Friend WithEvents lblMobileNo As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents ChkRemember As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbrgrid As System.Windows.Forms.RadioButton
    Friend WithEvents rbserver2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbserver1 As System.Windows.Forms.RadioButton
End Class
