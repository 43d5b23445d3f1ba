<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox_unsigned = New System.Windows.Forms.TextBox
        Me.Button_unsigned = New System.Windows.Forms.Button
        Me.Button_cer = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox_cer = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox_key = New System.Windows.Forms.TextBox
        Me.Button_key = New System.Windows.Forms.Button
        Me.TextBox_code = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Button_sign = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox_save = New System.Windows.Forms.TextBox
        Me.Button_save = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox_signsis_exe = New System.Windows.Forms.TextBox
        Me.Button_signsis_exe = New System.Windows.Forms.Button
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Unsigned 文件(sis):"
        '
        'TextBox_unsigned
        '
        Me.TextBox_unsigned.Location = New System.Drawing.Point(14, 74)
        Me.TextBox_unsigned.Name = "TextBox_unsigned"
        Me.TextBox_unsigned.ReadOnly = True
        Me.TextBox_unsigned.Size = New System.Drawing.Size(373, 21)
        Me.TextBox_unsigned.TabIndex = 11
        '
        'Button_unsigned
        '
        Me.Button_unsigned.Location = New System.Drawing.Point(405, 72)
        Me.Button_unsigned.Name = "Button_unsigned"
        Me.Button_unsigned.Size = New System.Drawing.Size(117, 23)
        Me.Button_unsigned.TabIndex = 2
        Me.Button_unsigned.Text = "选择..."
        Me.Button_unsigned.UseVisualStyleBackColor = True
        '
        'Button_cer
        '
        Me.Button_cer.Location = New System.Drawing.Point(405, 122)
        Me.Button_cer.Name = "Button_cer"
        Me.Button_cer.Size = New System.Drawing.Size(117, 23)
        Me.Button_cer.TabIndex = 3
        Me.Button_cer.Text = "选择..."
        Me.Button_cer.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "证书文件(cer):"
        '
        'TextBox_cer
        '
        Me.TextBox_cer.Location = New System.Drawing.Point(14, 124)
        Me.TextBox_cer.Name = "TextBox_cer"
        Me.TextBox_cer.ReadOnly = True
        Me.TextBox_cer.Size = New System.Drawing.Size(373, 21)
        Me.TextBox_cer.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 159)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "密匙文件(key):"
        '
        'TextBox_key
        '
        Me.TextBox_key.Location = New System.Drawing.Point(14, 174)
        Me.TextBox_key.Name = "TextBox_key"
        Me.TextBox_key.ReadOnly = True
        Me.TextBox_key.Size = New System.Drawing.Size(253, 21)
        Me.TextBox_key.TabIndex = 7
        '
        'Button_key
        '
        Me.Button_key.Location = New System.Drawing.Point(405, 172)
        Me.Button_key.Name = "Button_key"
        Me.Button_key.Size = New System.Drawing.Size(117, 23)
        Me.Button_key.TabIndex = 8
        Me.Button_key.Text = "选择..."
        Me.Button_key.UseVisualStyleBackColor = True
        '
        'TextBox_code
        '
        Me.TextBox_code.Enabled = False
        Me.TextBox_code.Location = New System.Drawing.Point(273, 174)
        Me.TextBox_code.Name = "TextBox_code"
        Me.TextBox_code.Size = New System.Drawing.Size(114, 21)
        Me.TextBox_code.TabIndex = 9
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(273, 158)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(54, 16)
        Me.CheckBox1.TabIndex = 10
        Me.CheckBox1.Text = "密码:"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button_sign
        '
        Me.Button_sign.Location = New System.Drawing.Point(14, 272)
        Me.Button_sign.Name = "Button_sign"
        Me.Button_sign.Size = New System.Drawing.Size(508, 33)
        Me.Button_sign.TabIndex = 1
        Me.Button_sign.Text = "!Sign it!(&S)"
        Me.Button_sign.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 208)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Sign 输出文件:"
        '
        'TextBox_save
        '
        Me.TextBox_save.Location = New System.Drawing.Point(14, 223)
        Me.TextBox_save.Name = "TextBox_save"
        Me.TextBox_save.ReadOnly = True
        Me.TextBox_save.Size = New System.Drawing.Size(373, 21)
        Me.TextBox_save.TabIndex = 13
        '
        'Button_save
        '
        Me.Button_save.Location = New System.Drawing.Point(405, 222)
        Me.Button_save.Name = "Button_save"
        Me.Button_save.Size = New System.Drawing.Size(117, 23)
        Me.Button_save.TabIndex = 14
        Me.Button_save.Text = "选择..."
        Me.Button_save.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 12)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "选择Signsis.exe程序"
        '
        'TextBox_signsis_exe
        '
        Me.TextBox_signsis_exe.Location = New System.Drawing.Point(14, 24)
        Me.TextBox_signsis_exe.Name = "TextBox_signsis_exe"
        Me.TextBox_signsis_exe.ReadOnly = True
        Me.TextBox_signsis_exe.Size = New System.Drawing.Size(373, 21)
        Me.TextBox_signsis_exe.TabIndex = 16
        '
        'Button_signsis_exe
        '
        Me.Button_signsis_exe.Location = New System.Drawing.Point(405, 22)
        Me.Button_signsis_exe.Name = "Button_signsis_exe"
        Me.Button_signsis_exe.Size = New System.Drawing.Size(117, 23)
        Me.Button_signsis_exe.TabIndex = 17
        Me.Button_signsis_exe.Text = "选择..."
        Me.Button_signsis_exe.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(385, 317)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(137, 12)
        Me.LinkLabel1.TabIndex = 18
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://www.forum.example"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(537, 338)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Button_signsis_exe)
        Me.Controls.Add(Me.TextBox_signsis_exe)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Button_save)
        Me.Controls.Add(Me.TextBox_save)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button_sign)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TextBox_code)
        Me.Controls.Add(Me.Button_key)
        Me.Controls.Add(Me.TextBox_key)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox_cer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button_cer)
        Me.Controls.Add(Me.Button_unsigned)
        Me.Controls.Add(Me.TextBox_unsigned)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SignTool v0.1 by sample_author"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_unsigned As System.Windows.Forms.TextBox
    Friend WithEvents Button_unsigned As System.Windows.Forms.Button
    Friend WithEvents Button_cer As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_cer As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox_key As System.Windows.Forms.TextBox
    Friend WithEvents Button_key As System.Windows.Forms.Button
    Friend WithEvents TextBox_code As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button_sign As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_save As System.Windows.Forms.TextBox
    Friend WithEvents Button_save As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox_signsis_exe As System.Windows.Forms.TextBox
    Friend WithEvents Button_signsis_exe As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

End Class
