<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangePageParams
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangePageParams))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.cmbImageFull = New System.Windows.Forms.ComboBox()
        Me.cmbImageBlank = New System.Windows.Forms.ComboBox()
        Me.btnScanner = New System.Windows.Forms.Button()
        Me.btnPC = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtOutputName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.prgBar = New System.Windows.Forms.ProgressBar()
        Me.GetImage = New System.Windows.Forms.OpenFileDialog()
        Me.chkSingleImage = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 43)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(159, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Titulek stránky"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(159, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Obrázek barevný"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(189, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Obrázek bez rastru"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "ID Stránky"
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(213, 6)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(246, 27)
        Me.txtID.TabIndex = 5
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(213, 40)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(304, 27)
        Me.txtTitle.TabIndex = 6
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(333, 267)
        Me.btnNew.Margin = New System.Windows.Forms.Padding(0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(184, 34)
        Me.btnNew.TabIndex = 11
        Me.btnNew.Text = "Vytvoř novou"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'cmbImageFull
        '
        Me.cmbImageFull.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImageFull.FormattingEnabled = True
        Me.cmbImageFull.Location = New System.Drawing.Point(213, 71)
        Me.cmbImageFull.Name = "cmbImageFull"
        Me.cmbImageFull.Size = New System.Drawing.Size(304, 28)
        Me.cmbImageFull.TabIndex = 12
        '
        'cmbImageBlank
        '
        Me.cmbImageBlank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImageBlank.FormattingEnabled = True
        Me.cmbImageBlank.ItemHeight = 20
        Me.cmbImageBlank.Location = New System.Drawing.Point(213, 129)
        Me.cmbImageBlank.Name = "cmbImageBlank"
        Me.cmbImageBlank.Size = New System.Drawing.Size(304, 28)
        Me.cmbImageBlank.TabIndex = 13
        '
        'btnScanner
        '
        Me.btnScanner.Enabled = False
        Me.btnScanner.Location = New System.Drawing.Point(264, 20)
        Me.btnScanner.Name = "btnScanner"
        Me.btnScanner.Size = New System.Drawing.Size(110, 34)
        Me.btnScanner.TabIndex = 14
        Me.btnScanner.Text = "Scanner"
        Me.btnScanner.UseVisualStyleBackColor = True
        '
        'btnPC
        '
        Me.btnPC.Enabled = False
        Me.btnPC.Location = New System.Drawing.Point(380, 20)
        Me.btnPC.Name = "btnPC"
        Me.btnPC.Size = New System.Drawing.Size(115, 34)
        Me.btnPC.TabIndex = 15
        Me.btnPC.Text = "Počítač"
        Me.btnPC.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtOutputName)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.prgBar)
        Me.GroupBox1.Controls.Add(Me.btnScanner)
        Me.GroupBox1.Controls.Add(Me.btnPC)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 165)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(501, 91)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Nahrát obrázek"
        '
        'txtOutputName
        '
        Me.txtOutputName.Location = New System.Drawing.Point(71, 24)
        Me.txtOutputName.Name = "txtOutputName"
        Me.txtOutputName.Size = New System.Drawing.Size(187, 27)
        Me.txtOutputName.TabIndex = 18
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 20)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Jméno"
        '
        'prgBar
        '
        Me.prgBar.Location = New System.Drawing.Point(10, 60)
        Me.prgBar.Name = "prgBar"
        Me.prgBar.Size = New System.Drawing.Size(485, 23)
        Me.prgBar.TabIndex = 16
        '
        'GetImage
        '
        Me.GetImage.FileName = "OpenFileDialog1"
        Me.GetImage.Filter = "Obrázky|*.jpg;*.bmp|Adobe PDF|*.pdf"
        Me.GetImage.Title = "Vyberte obrázek pro podklad"
        '
        'chkSingleImage
        '
        Me.chkSingleImage.AutoSize = True
        Me.chkSingleImage.Location = New System.Drawing.Point(213, 106)
        Me.chkSingleImage.Name = "chkSingleImage"
        Me.chkSingleImage.Size = New System.Drawing.Size(18, 17)
        Me.chkSingleImage.TabIndex = 17
        Me.chkSingleImage.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 103)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(159, 20)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Pouze 1 obrázek"
        '
        'frmChangePageParams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(526, 308)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.chkSingleImage)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmbImageBlank)
        Me.Controls.Add(Me.cmbImageFull)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtID)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangePageParams"
        Me.Text = "Parametry stránky formuláře"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtImageFull As System.Windows.Forms.TextBox
    Friend WithEvents txtImageBlank As System.Windows.Forms.TextBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents cmbImageFull As System.Windows.Forms.ComboBox
    Friend WithEvents cmbImageBlank As System.Windows.Forms.ComboBox
    Friend WithEvents btnScanner As System.Windows.Forms.Button
    Friend WithEvents btnPC As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents prgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents GetImage As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtOutputName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkSingleImage As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
