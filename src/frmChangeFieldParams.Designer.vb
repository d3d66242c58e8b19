<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeFieldParams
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangeFieldParams))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbTYPE = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtNumRows = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.txtWidth = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtHeight = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLeft = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTop = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblMaxFontSize = New System.Windows.Forms.Label()
        Me.txtFontSpacing = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtFontSize = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.chkBold = New System.Windows.Forms.CheckBox()
        Me.cmbAlignment = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtMaxChars = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.chkSvazane = New System.Windows.Forms.CheckBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.cmbMaster = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtPrecision = New FenraVik.frmChangeFieldParams.MyNumericUpDown()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cmbCheck = New System.Windows.Forms.ComboBox()
        Me.lblMaxChars = New System.Windows.Forms.Label()
        Me.cmbExpresion = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.pnlPopup = New System.Windows.Forms.Panel()
        Me.grdOption = New System.Windows.Forms.DataGridView()
        Me.colKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDisplay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtDisplayField = New System.Windows.Forms.TextBox()
        Me.txtSource = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtKeyField = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.txtExpresion = New System.Windows.Forms.TextBox()
        Me.mnuXMLField = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.txtNumRows, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.txtFontSpacing, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxChars, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrecision, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.pnlPopup.SuspendLayout()
        CType(Me.grdOption, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(189, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Typ vstupního pole"
        '
        'cmbTYPE
        '
        Me.cmbTYPE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTYPE.FormattingEnabled = True
        Me.cmbTYPE.Items.AddRange(New Object() {"Text", "Numeric", "Digits", "Date", "Check", "ReadOnly", "Calculate", "Copy", "Invisible", "Switch", "InverseSwitch", "List", "EditBox"})
        Me.cmbTYPE.Location = New System.Drawing.Point(221, 16)
        Me.cmbTYPE.Name = "cmbTYPE"
        Me.cmbTYPE.Size = New System.Drawing.Size(246, 28)
        Me.cmbTYPE.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "ID pole"
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(221, 51)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(246, 27)
        Me.txtID.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.txtNumRows)
        Me.GroupBox1.Controls.Add(Me.txtWidth)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtHeight)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtLeft)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtTop)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 461)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(442, 118)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rozměry"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(35, 83)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(119, 20)
        Me.Label18.TabIndex = 18
        Me.Label18.Text = "Počet řádků"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNumRows
        '
        Me.txtNumRows.Location = New System.Drawing.Point(309, 81)
        Me.txtNumRows.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtNumRows.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtNumRows.Name = "txtNumRows"
        Me.txtNumRows.Size = New System.Drawing.Size(64, 27)
        Me.txtNumRows.TabIndex = 17
        Me.txtNumRows.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtNumRows.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(309, 50)
        Me.txtWidth.Maximum = New Decimal(New Integer() {2200, 0, 0, 0})
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(120, 27)
        Me.txtWidth.TabIndex = 7
        Me.txtWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtWidth.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(244, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Šířka"
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(100, 50)
        Me.txtHeight.Maximum = New Decimal(New Integer() {3100, 0, 0, 0})
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(120, 27)
        Me.txtHeight.TabIndex = 5
        Me.txtHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHeight.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(35, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 20)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Výška"
        '
        'txtLeft
        '
        Me.txtLeft.Location = New System.Drawing.Point(309, 19)
        Me.txtLeft.Maximum = New Decimal(New Integer() {2200, 0, 0, 0})
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.Size = New System.Drawing.Size(120, 27)
        Me.txtLeft.TabIndex = 3
        Me.txtLeft.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtLeft.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(244, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 20)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Vlevo"
        '
        'txtTop
        '
        Me.txtTop.Location = New System.Drawing.Point(100, 19)
        Me.txtTop.Maximum = New Decimal(New Integer() {3100, 0, 0, 0})
        Me.txtTop.Name = "txtTop"
        Me.txtTop.Size = New System.Drawing.Size(120, 27)
        Me.txtTop.TabIndex = 1
        Me.txtTop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTop.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(35, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Zhora"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(20, 123)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(169, 20)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Max. počet znaků"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblMaxFontSize)
        Me.GroupBox2.Controls.Add(Me.txtFontSpacing)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtFontSize)
        Me.GroupBox2.Controls.Add(Me.chkBold)
        Me.GroupBox2.Controls.Add(Me.cmbAlignment)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Location = New System.Drawing.Point(24, 289)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(442, 166)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Parametry tisku"
        '
        'lblMaxFontSize
        '
        Me.lblMaxFontSize.AutoSize = True
        Me.lblMaxFontSize.Location = New System.Drawing.Point(259, 23)
        Me.lblMaxFontSize.Name = "lblMaxFontSize"
        Me.lblMaxFontSize.Size = New System.Drawing.Size(109, 20)
        Me.lblMaxFontSize.TabIndex = 8
        Me.lblMaxFontSize.Text = "lblMaxFont"
        '
        'txtFontSpacing
        '
        Me.txtFontSpacing.DecimalPlaces = 1
        Me.txtFontSpacing.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.txtFontSpacing.Location = New System.Drawing.Point(197, 112)
        Me.txtFontSpacing.Name = "txtFontSpacing"
        Me.txtFontSpacing.Size = New System.Drawing.Size(73, 27)
        Me.txtFontSpacing.TabIndex = 7
        Me.txtFontSpacing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFontSpacing.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(35, 114)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(129, 20)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Rozteč znaků"
        '
        'txtFontSize
        '
        Me.txtFontSize.Location = New System.Drawing.Point(197, 21)
        Me.txtFontSize.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.txtFontSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtFontSize.Name = "txtFontSize"
        Me.txtFontSize.Size = New System.Drawing.Size(47, 27)
        Me.txtFontSize.TabIndex = 1
        Me.txtFontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtFontSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkBold
        '
        Me.chkBold.AutoSize = True
        Me.chkBold.Location = New System.Drawing.Point(197, 54)
        Me.chkBold.Name = "chkBold"
        Me.chkBold.Size = New System.Drawing.Size(18, 17)
        Me.chkBold.TabIndex = 3
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'cmbAlignment
        '
        Me.cmbAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlignment.FormattingEnabled = True
        Me.cmbAlignment.Items.AddRange(New Object() {"Left", "Right", "Center"})
        Me.cmbAlignment.Location = New System.Drawing.Point(197, 77)
        Me.cmbAlignment.Name = "cmbAlignment"
        Me.cmbAlignment.Size = New System.Drawing.Size(235, 28)
        Me.cmbAlignment.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(35, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(99, 20)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Zarovnání"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(35, 51)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(119, 20)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Tučné písmo"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(35, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(149, 20)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Velikost písma"
        '
        'txtMaxChars
        '
        Me.txtMaxChars.Location = New System.Drawing.Point(221, 121)
        Me.txtMaxChars.Maximum = New Decimal(New Integer() {150, 0, 0, 0})
        Me.txtMaxChars.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtMaxChars.Name = "txtMaxChars"
        Me.txtMaxChars.Size = New System.Drawing.Size(64, 27)
        Me.txtMaxChars.TabIndex = 5
        Me.txtMaxChars.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMaxChars.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(20, 194)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(99, 20)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Hlavní ID"
        '
        'chkSvazane
        '
        Me.chkSvazane.AutoSize = True
        Me.chkSvazane.Location = New System.Drawing.Point(221, 263)
        Me.chkSvazane.Name = "chkSvazane"
        Me.chkSvazane.Size = New System.Drawing.Size(171, 24)
        Me.chkSvazane.TabIndex = 11
        Me.chkSvazane.Text = "Ukázat svázané"
        Me.chkSvazane.UseVisualStyleBackColor = True
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(24, 258)
        Me.btnNew.Margin = New System.Windows.Forms.Padding(0)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(184, 28)
        Me.btnNew.TabIndex = 10
        Me.btnNew.Text = "Vytvoř nové"
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'cmbMaster
        '
        Me.cmbMaster.FormattingEnabled = True
        Me.cmbMaster.Location = New System.Drawing.Point(221, 191)
        Me.cmbMaster.Name = "cmbMaster"
        Me.cmbMaster.Size = New System.Drawing.Size(246, 28)
        Me.cmbMaster.Sorted = True
        Me.cmbMaster.TabIndex = 9
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(20, 158)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(169, 20)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Desetinných míst"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPrecision
        '
        Me.txtPrecision.Location = New System.Drawing.Point(221, 156)
        Me.txtPrecision.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.txtPrecision.Name = "txtPrecision"
        Me.txtPrecision.Size = New System.Drawing.Size(64, 27)
        Me.txtPrecision.TabIndex = 7
        Me.txtPrecision.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPrecision.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(499, 625)
        Me.TabControl1.TabIndex = 14
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.cmbCheck)
        Me.TabPage1.Controls.Add(Me.lblMaxChars)
        Me.TabPage1.Controls.Add(Me.cmbExpresion)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtPrecision)
        Me.TabPage1.Controls.Add(Me.cmbTYPE)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.cmbMaster)
        Me.TabPage1.Controls.Add(Me.txtID)
        Me.TabPage1.Controls.Add(Me.btnNew)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.chkSvazane)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.txtMaxChars)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(491, 592)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Hlavní údaje"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(20, 89)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(159, 20)
        Me.Label19.TabIndex = 18
        Me.Label19.Text = "Povolit když je"
        '
        'cmbCheck
        '
        Me.cmbCheck.FormattingEnabled = True
        Me.cmbCheck.Location = New System.Drawing.Point(220, 86)
        Me.cmbCheck.Name = "cmbCheck"
        Me.cmbCheck.Size = New System.Drawing.Size(246, 28)
        Me.cmbCheck.TabIndex = 17
        '
        'lblMaxChars
        '
        Me.lblMaxChars.AutoSize = True
        Me.lblMaxChars.Location = New System.Drawing.Point(291, 123)
        Me.lblMaxChars.Name = "lblMaxChars"
        Me.lblMaxChars.Size = New System.Drawing.Size(119, 20)
        Me.lblMaxChars.TabIndex = 16
        Me.lblMaxChars.Text = "lblMaxChars"
        '
        'cmbExpresion
        '
        Me.cmbExpresion.FormattingEnabled = True
        Me.cmbExpresion.Location = New System.Drawing.Point(221, 226)
        Me.cmbExpresion.Name = "cmbExpresion"
        Me.cmbExpresion.Size = New System.Drawing.Size(246, 28)
        Me.cmbExpresion.TabIndex = 15
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(20, 229)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(139, 20)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "Zdrojové pole"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlPopup)
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(491, 592)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Popup údaje"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlPopup
        '
        Me.pnlPopup.Controls.Add(Me.grdOption)
        Me.pnlPopup.Controls.Add(Me.txtDisplayField)
        Me.pnlPopup.Controls.Add(Me.txtSource)
        Me.pnlPopup.Controls.Add(Me.Label16)
        Me.pnlPopup.Controls.Add(Me.Label14)
        Me.pnlPopup.Controls.Add(Me.txtKeyField)
        Me.pnlPopup.Controls.Add(Me.Label15)
        Me.pnlPopup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPopup.Location = New System.Drawing.Point(3, 3)
        Me.pnlPopup.Name = "pnlPopup"
        Me.pnlPopup.Size = New System.Drawing.Size(485, 586)
        Me.pnlPopup.TabIndex = 9
        '
        'grdOption
        '
        Me.grdOption.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdOption.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKey, Me.colDisplay})
        Me.grdOption.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grdOption.Location = New System.Drawing.Point(0, 175)
        Me.grdOption.Name = "grdOption"
        Me.grdOption.RowTemplate.Height = 24
        Me.grdOption.Size = New System.Drawing.Size(485, 411)
        Me.grdOption.TabIndex = 8
        '
        'colKey
        '
        Me.colKey.HeaderText = "Klíč"
        Me.colKey.Name = "colKey"
        '
        'colDisplay
        '
        Me.colDisplay.HeaderText = "Zobrazení"
        Me.colDisplay.Name = "colDisplay"
        Me.colDisplay.Width = 320
        '
        'txtDisplayField
        '
        Me.txtDisplayField.Location = New System.Drawing.Point(211, 77)
        Me.txtDisplayField.Name = "txtDisplayField"
        Me.txtDisplayField.Size = New System.Drawing.Size(266, 27)
        Me.txtDisplayField.TabIndex = 5
        '
        'txtSource
        '
        Me.txtSource.Location = New System.Drawing.Point(211, 10)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(266, 27)
        Me.txtSource.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 80)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(169, 20)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Zobrazované pole"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 13)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(99, 20)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Zdroj dat"
        '
        'txtKeyField
        '
        Me.txtKeyField.Location = New System.Drawing.Point(211, 43)
        Me.txtKeyField.Name = "txtKeyField"
        Me.txtKeyField.Size = New System.Drawing.Size(266, 27)
        Me.txtKeyField.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 50)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(49, 20)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Klíč"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.txtExpresion)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(491, 592)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Výpočty"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'txtExpresion
        '
        Me.txtExpresion.ContextMenuStrip = Me.mnuXMLField
        Me.txtExpresion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExpresion.Location = New System.Drawing.Point(3, 3)
        Me.txtExpresion.Multiline = True
        Me.txtExpresion.Name = "txtExpresion"
        Me.txtExpresion.Size = New System.Drawing.Size(485, 586)
        Me.txtExpresion.TabIndex = 0
        '
        'mnuXMLField
        '
        Me.mnuXMLField.Name = "mnuXMLField"
        Me.mnuXMLField.Size = New System.Drawing.Size(61, 4)
        '
        'frmChangeFieldParams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(499, 625)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Courier New", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeFieldParams"
        Me.Text = "Parametry vstupního pole"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.txtNumRows, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.txtFontSpacing, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxChars, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrecision, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.pnlPopup.ResumeLayout(False)
        Me.pnlPopup.PerformLayout()
        CType(Me.grdOption, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbTYPE As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtWidth As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtHeight As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtLeft As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTop As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFontSize As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents chkBold As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtMaxChars As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents txtFontSpacing As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents chkSvazane As System.Windows.Forms.CheckBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents cmbMaster As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtPrecision As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtKeyField As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtDisplayField As System.Windows.Forms.TextBox
    Friend WithEvents grdOption As System.Windows.Forms.DataGridView
    Friend WithEvents colKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDisplay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtExpresion As System.Windows.Forms.TextBox
    Friend WithEvents pnlPopup As System.Windows.Forms.Panel
    Friend WithEvents mnuXMLField As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmbExpresion As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblMaxFontSize As System.Windows.Forms.Label
    Friend WithEvents lblMaxChars As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtNumRows As FenraVik.frmChangeFieldParams.MyNumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmbCheck As System.Windows.Forms.ComboBox
End Class
