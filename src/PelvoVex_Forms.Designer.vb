<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PelvoVex_Forms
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PelvoVex_Forms))
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblPopis = New System.Windows.Forms.Label()
        Me.lbl = New System.Windows.Forms.Label()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.MyProgressMaster = New System.Windows.Forms.Label()
        Me.MyProgress = New System.Windows.Forms.Label()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.getDir = New System.Windows.Forms.FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.Color.Transparent
        Me.lblPassword.Location = New System.Drawing.Point(12, 100)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(249, 20)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = "Heslo pro editační režim"
        Me.lblPassword.Visible = False
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(271, 97)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(196, 27)
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(454, 53)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(19, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(448, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        '
        'lblPopis
        '
        Me.lblPopis.BackColor = System.Drawing.Color.Transparent
        Me.lblPopis.ForeColor = System.Drawing.Color.Maroon
        Me.lblPopis.Location = New System.Drawing.Point(16, 124)
        Me.lblPopis.Name = "lblPopis"
        Me.lblPopis.Size = New System.Drawing.Size(451, 25)
        Me.lblPopis.TabIndex = 4
        Me.lblPopis.Text = "Label3"
        Me.lblPopis.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl
        '
        Me.lbl.BackColor = System.Drawing.Color.Transparent
        Me.lbl.ForeColor = System.Drawing.Color.Maroon
        Me.lbl.Location = New System.Drawing.Point(16, 124)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(451, 25)
        Me.lbl.TabIndex = 4
        Me.lbl.Text = "Label3"
        Me.lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Worker
        '
        '
        'MyProgressMaster
        '
        Me.MyProgressMaster.BackColor = System.Drawing.Color.Transparent
        Me.MyProgressMaster.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MyProgressMaster.Location = New System.Drawing.Point(13, 149)
        Me.MyProgressMaster.Name = "MyProgressMaster"
        Me.MyProgressMaster.Size = New System.Drawing.Size(454, 16)
        Me.MyProgressMaster.TabIndex = 6
        Me.MyProgressMaster.Visible = False
        '
        'MyProgress
        '
        Me.MyProgress.BackColor = System.Drawing.Color.ForestGreen
        Me.MyProgress.Location = New System.Drawing.Point(14, 150)
        Me.MyProgress.Name = "MyProgress"
        Me.MyProgress.Size = New System.Drawing.Size(451, 13)
        Me.MyProgress.TabIndex = 7
        Me.MyProgress.Visible = False
        '
        'btnAbort
        '
        Me.btnAbort.AutoSize = True
        Me.btnAbort.Location = New System.Drawing.Point(392, 173)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(75, 30)
        Me.btnAbort.TabIndex = 8
        Me.btnAbort.Text = "Konec"
        Me.btnAbort.UseVisualStyleBackColor = True
        Me.btnAbort.Visible = False
        '
        'getDir
        '
        Me.getDir.RootFolder = System.Environment.SpecialFolder.LocalApplicationData
        '
        'PelvoVex_Forms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(479, 215)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.MyProgress)
        Me.Controls.Add(Me.MyProgressMaster)
        Me.Controls.Add(Me.lblPopis)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PelvoVex_Forms"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PelvoVex formuláře - starter"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblPopis As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MyProgressMaster As System.Windows.Forms.Label
    Friend WithEvents MyProgress As System.Windows.Forms.Label
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents getDir As FolderBrowserDialog
End Class
