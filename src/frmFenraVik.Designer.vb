<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFenraVik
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFenraVik))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.mnuSoubor = New System.Windows.Forms.ToolStripMenuItem
        Me.itmTISK = New System.Windows.Forms.ToolStripMenuItem
        Me.itmADOBE = New System.Windows.Forms.ToolStripMenuItem
        Me.itmSAVE = New System.Windows.Forms.ToolStripMenuItem
        Me.itmXML = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.itmKONEC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFormular = New System.Windows.Forms.ToolStripMenuItem
        Me.itmPodklad = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.itmOpravy = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.itmFTP = New System.Windows.Forms.ToolStripMenuItem
        Me.itmSaveSource = New System.Windows.Forms.ToolStripMenuItem
        Me.itmSaveSourceAs = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.GetFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.ResizeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.mnuNewAction = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmOprava = New System.Windows.Forms.ToolStripMenuItem
        Me.itmZruseni = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.MenuStrip.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.mnuNewAction.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSoubor, Me.mnuFormular, Me.mnuEdit})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(999, 24)
        Me.MenuStrip.TabIndex = 0
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'mnuSoubor
        '
        Me.mnuSoubor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmTISK, Me.itmADOBE, Me.itmSAVE, Me.itmXML, Me.ToolStripSeparator1, Me.itmKONEC})
        Me.mnuSoubor.Name = "mnuSoubor"
        Me.mnuSoubor.Size = New System.Drawing.Size(57, 20)
        Me.mnuSoubor.Text = "Soubor"
        '
        'itmTISK
        '
        Me.itmTISK.Image = My.Resources.Resources.PDriver
        Me.itmTISK.Name = "itmTISK"
        Me.itmTISK.Size = New System.Drawing.Size(152, 22)
        Me.itmTISK.Text = "Tiskni"
        '
        'itmADOBE
        '
        Me.itmADOBE.Image = My.Resources.Resources.icoPDF
        Me.itmADOBE.Name = "itmADOBE"
        Me.itmADOBE.Size = New System.Drawing.Size(152, 22)
        Me.itmADOBE.Text = "Adobe - PDF"
        Me.itmADOBE.ToolTipText = "Otevře formulář v programu Adobe Reader"
        '
        'itmSAVE
        '
        Me.itmSAVE.Image = My.Resources.Resources.adobe_save
        Me.itmSAVE.Name = "itmSAVE"
        Me.itmSAVE.Size = New System.Drawing.Size(152, 22)
        Me.itmSAVE.Text = "Ulož - PDF"
        Me.itmSAVE.ToolTipText = "Uloží formulář ve formátu PDF (Adobe Reader)"
        '
        'itmXML
        '
        Me.itmXML.Enabled = False
        Me.itmXML.Name = "itmXML"
        Me.itmXML.Size = New System.Drawing.Size(152, 22)
        Me.itmXML.Text = "XML"
        Me.itmXML.ToolTipText = "Uloží obsah formuláře ve tavru XML"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'itmKONEC
        '
        Me.itmKONEC.Name = "itmKONEC"
        Me.itmKONEC.Size = New System.Drawing.Size(152, 22)
        Me.itmKONEC.Text = "Konec"
        '
        'mnuFormular
        '
        Me.mnuFormular.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmPodklad})
        Me.mnuFormular.Name = "mnuFormular"
        Me.mnuFormular.Size = New System.Drawing.Size(67, 20)
        Me.mnuFormular.Text = "Formulář"
        '
        'itmPodklad
        '
        Me.itmPodklad.Enabled = False
        Me.itmPodklad.Name = "itmPodklad"
        Me.itmPodklad.Size = New System.Drawing.Size(152, 22)
        Me.itmPodklad.Text = "Bez podkladu"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmOpravy, Me.ToolStripSeparator2, Me.itmFTP, Me.itmSaveSource, Me.itmSaveSourceAs})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(57, 20)
        Me.mnuEdit.Text = "Editace"
        '
        'itmOpravy
        '
        Me.itmOpravy.Name = "itmOpravy"
        Me.itmOpravy.Size = New System.Drawing.Size(273, 22)
        Me.itmOpravy.Text = "Přepnout do režimu opravy formuláře"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(270, 6)
        '
        'itmFTP
        '
        Me.itmFTP.Name = "itmFTP"
        Me.itmFTP.Size = New System.Drawing.Size(273, 22)
        Me.itmFTP.Text = "Odeslat na WWW"
        '
        'itmSaveSource
        '
        Me.itmSaveSource.Name = "itmSaveSource"
        Me.itmSaveSource.Size = New System.Drawing.Size(273, 22)
        Me.itmSaveSource.Text = "Uložit"
        '
        'itmSaveSourceAs
        '
        Me.itmSaveSourceAs.Enabled = False
        Me.itmSaveSourceAs.Name = "itmSaveSourceAs"
        Me.itmSaveSourceAs.Size = New System.Drawing.Size(273, 22)
        Me.itmSaveSourceAs.Text = "Uložit jako"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.TabControl)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(999, 487)
        Me.Panel1.TabIndex = 1
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPage1)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(982, 2000)
        Me.TabControl.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(974, 1971)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ResizeTimer
        '
        Me.ResizeTimer.Interval = 300
        '
        'mnuNewAction
        '
        Me.mnuNewAction.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmOprava, Me.itmZruseni})
        Me.mnuNewAction.Name = "mnuNewAction"
        Me.mnuNewAction.Size = New System.Drawing.Size(114, 48)
        '
        'itmOprava
        '
        Me.itmOprava.Name = "itmOprava"
        Me.itmOprava.Size = New System.Drawing.Size(113, 22)
        Me.itmOprava.Text = "Opravit"
        '
        'itmZruseni
        '
        Me.itmZruseni.Name = "itmZruseni"
        Me.itmZruseni.Size = New System.Drawing.Size(113, 22)
        Me.itmZruseni.Text = "Zrušit"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'frmFenraVik
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(999, 511)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmFenraVik"
        Me.Text = "FenraVik"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.mnuNewAction.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSoubor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmSAVE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmXML As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmADOBE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents itmKONEC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GetFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ResizeTimer As System.Windows.Forms.Timer
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents mnuFormular As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmPodklad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewAction As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents itmOprava As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmZruseni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmOpravy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents itmFTP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmSaveSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmSaveSourceAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents itmTISK As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

End Class
