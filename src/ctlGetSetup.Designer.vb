<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlGetSetup
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMaxChars = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDesMist = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ColorDialog = New System.Windows.Forms.ColorDialog()
        Me.btnEnabledBack = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnDropDownFore = New System.Windows.Forms.Button()
        Me.btnDropDownBack = New System.Windows.Forms.Button()
        Me.btnDisabledFore = New System.Windows.Forms.Button()
        Me.btnDisabledBack = New System.Windows.Forms.Button()
        Me.btnEnabledFore = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbAlignment = New System.Windows.Forms.ComboBox()
        Me.chkSelectOnEntry = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.btnFont = New System.Windows.Forms.Button()
        Me.txtFont = New System.Windows.Forms.TextBox()
        Me.txtDropDownFont = New System.Windows.Forms.TextBox()
        Me.btnDropDownFont = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        CType(Me.txtMaxChars, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDesMist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbType
        '
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(91, 4)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(308, 24)
        Me.cmbType.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Typ pole"
        '
        'txtMaxChars
        '
        Me.txtMaxChars.Location = New System.Drawing.Point(91, 36)
        Me.txtMaxChars.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.txtMaxChars.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtMaxChars.Name = "txtMaxChars"
        Me.txtMaxChars.Size = New System.Drawing.Size(79, 22)
        Me.txtMaxChars.TabIndex = 2
        Me.txtMaxChars.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMaxChars.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 17)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Max. znaků"
        '
        'txtDesMist
        '
        Me.txtDesMist.Location = New System.Drawing.Point(91, 65)
        Me.txtDesMist.Name = "txtDesMist"
        Me.txtDesMist.Size = New System.Drawing.Size(79, 22)
        Me.txtDesMist.TabIndex = 4
        Me.txtDesMist.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 17)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Des. míst"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(324, 109)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "Ok"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.AutoSize = True
        Me.btnCancel.Location = New System.Drawing.Point(324, 138)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 27)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ColorDialog
        '
        Me.ColorDialog.AnyColor = True
        '
        'btnEnabledBack
        '
        Me.btnEnabledBack.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.btnEnabledBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnabledBack.Location = New System.Drawing.Point(89, 42)
        Me.btnEnabledBack.Name = "btnEnabledBack"
        Me.btnEnabledBack.Size = New System.Drawing.Size(25, 23)
        Me.btnEnabledBack.TabIndex = 8
        Me.btnEnabledBack.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.btnDropDownFore)
        Me.GroupBox1.Controls.Add(Me.btnDropDownBack)
        Me.GroupBox1.Controls.Add(Me.btnDisabledFore)
        Me.GroupBox1.Controls.Add(Me.btnDisabledBack)
        Me.GroupBox1.Controls.Add(Me.btnEnabledFore)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.btnEnabledBack)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(305, 103)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Barvy"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(204, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 17)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "DropDown"
        '
        'btnDropDownFore
        '
        Me.btnDropDownFore.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.btnDropDownFore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDropDownFore.Location = New System.Drawing.Point(227, 71)
        Me.btnDropDownFore.Name = "btnDropDownFore"
        Me.btnDropDownFore.Size = New System.Drawing.Size(25, 23)
        Me.btnDropDownFore.TabIndex = 17
        Me.btnDropDownFore.UseVisualStyleBackColor = False
        '
        'btnDropDownBack
        '
        Me.btnDropDownBack.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.btnDropDownBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDropDownBack.Location = New System.Drawing.Point(227, 42)
        Me.btnDropDownBack.Name = "btnDropDownBack"
        Me.btnDropDownBack.Size = New System.Drawing.Size(25, 23)
        Me.btnDropDownBack.TabIndex = 16
        Me.btnDropDownBack.UseVisualStyleBackColor = False
        '
        'btnDisabledFore
        '
        Me.btnDisabledFore.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.btnDisabledFore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDisabledFore.Location = New System.Drawing.Point(153, 71)
        Me.btnDisabledFore.Name = "btnDisabledFore"
        Me.btnDisabledFore.Size = New System.Drawing.Size(25, 23)
        Me.btnDisabledFore.TabIndex = 15
        Me.btnDisabledFore.UseVisualStyleBackColor = False
        '
        'btnDisabledBack
        '
        Me.btnDisabledBack.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.btnDisabledBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDisabledBack.Location = New System.Drawing.Point(153, 42)
        Me.btnDisabledBack.Name = "btnDisabledBack"
        Me.btnDisabledBack.Size = New System.Drawing.Size(25, 23)
        Me.btnDisabledBack.TabIndex = 14
        Me.btnDisabledBack.UseVisualStyleBackColor = False
        '
        'btnEnabledFore
        '
        Me.btnEnabledFore.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.btnEnabledFore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEnabledFore.Location = New System.Drawing.Point(89, 71)
        Me.btnEnabledFore.Name = "btnEnabledFore"
        Me.btnEnabledFore.Size = New System.Drawing.Size(25, 23)
        Me.btnEnabledFore.TabIndex = 13
        Me.btnEnabledFore.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 74)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 17)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Písmo"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 45)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Pozadí"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(132, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 17)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Neaktivní"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(77, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 17)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Aktivní"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(239, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 17)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Zarovnání"
        '
        'cmbAlignment
        '
        Me.cmbAlignment.FormattingEnabled = True
        Me.cmbAlignment.Location = New System.Drawing.Point(317, 35)
        Me.cmbAlignment.Name = "cmbAlignment"
        Me.cmbAlignment.Size = New System.Drawing.Size(82, 24)
        Me.cmbAlignment.TabIndex = 11
        '
        'chkSelectOnEntry
        '
        Me.chkSelectOnEntry.AutoSize = True
        Me.chkSelectOnEntry.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSelectOnEntry.Location = New System.Drawing.Point(197, 66)
        Me.chkSelectOnEntry.Name = "chkSelectOnEntry"
        Me.chkSelectOnEntry.Size = New System.Drawing.Size(137, 21)
        Me.chkSelectOnEntry.TabIndex = 12
        Me.chkSelectOnEntry.Text = "Vybrat při vstupu"
        Me.chkSelectOnEntry.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 203)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 17)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Font"
        '
        'btnFont
        '
        Me.btnFont.Location = New System.Drawing.Point(373, 200)
        Me.btnFont.Name = "btnFont"
        Me.btnFont.Size = New System.Drawing.Size(26, 23)
        Me.btnFont.TabIndex = 14
        Me.btnFont.Text = "…"
        Me.btnFont.UseVisualStyleBackColor = True
        '
        'txtFont
        '
        Me.txtFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtFont.Location = New System.Drawing.Point(118, 200)
        Me.txtFont.Name = "txtFont"
        Me.txtFont.ReadOnly = True
        Me.txtFont.Size = New System.Drawing.Size(249, 21)
        Me.txtFont.TabIndex = 15
        '
        'txtDropDownFont
        '
        Me.txtDropDownFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.txtDropDownFont.Location = New System.Drawing.Point(118, 227)
        Me.txtDropDownFont.Name = "txtDropDownFont"
        Me.txtDropDownFont.ReadOnly = True
        Me.txtDropDownFont.Size = New System.Drawing.Size(249, 21)
        Me.txtDropDownFont.TabIndex = 18
        '
        'btnDropDownFont
        '
        Me.btnDropDownFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.btnDropDownFont.Location = New System.Drawing.Point(373, 227)
        Me.btnDropDownFont.Name = "btnDropDownFont"
        Me.btnDropDownFont.Size = New System.Drawing.Size(26, 23)
        Me.btnDropDownFont.TabIndex = 17
        Me.btnDropDownFont.Text = "…"
        Me.btnDropDownFont.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 230)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(106, 17)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "DropDown Font"
        '
        'ctlGetSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtDropDownFont)
        Me.Controls.Add(Me.btnDropDownFont)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtFont)
        Me.Controls.Add(Me.btnFont)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.chkSelectOnEntry)
        Me.Controls.Add(Me.cmbAlignment)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDesMist)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMaxChars)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbType)
        Me.Name = "ctlGetSetup"
        Me.Size = New System.Drawing.Size(410, 262)
        CType(Me.txtMaxChars, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDesMist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMaxChars As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDesMist As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ColorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents btnEnabledBack As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnDisabledFore As System.Windows.Forms.Button
    Friend WithEvents btnDisabledBack As System.Windows.Forms.Button
    Friend WithEvents btnEnabledFore As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents chkSelectOnEntry As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents btnFont As System.Windows.Forms.Button
    Friend WithEvents txtFont As System.Windows.Forms.TextBox
    Friend WithEvents txtDropDownFont As System.Windows.Forms.TextBox
    Friend WithEvents btnDropDownFont As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnDropDownFore As System.Windows.Forms.Button
    Friend WithEvents btnDropDownBack As System.Windows.Forms.Button
End Class
