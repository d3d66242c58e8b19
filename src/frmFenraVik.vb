Imports System.IO
Imports System.Xml
Imports EkoSoftPDF

Partial Public Class frmFenraVik
    ''' <summary>
    ''' Returned by GETPARAMS; Cancel makes FenraVik_Load close the form.
    ''' </summary>
    Protected Enum RunAction
        ''' <summary>
        ''' Edit keeps the mnuEdit menu and makes the PDF text blue; it comes only from a leading
        ''' "/Edit" argument in the multi-argument start.
        ''' </summary>
        Edit
        Run
        Cancel
    End Enum
    Protected Enum OldRec
        poradi = 0
        l_okraj
        h_okraj
        DELKA
        VYSKA
        je_vypln
        vypln_col
        je_cara
        cara_col
        cara_sirka
        txtleft
        txttop
        txtright
        txtbottom
        velikost
        bold
        italic
        barva
        zarovnej
        oval
        spacing
        opakuj
        typ
        vazba
        datatype
        cHODNOTA
    End Enum
    Protected Enum FindResult
        EditObject
        NewObject
        NewPage
        EditPage
        None
    End Enum
    ''' <summary>
    ''' Loaded by the RidiciXML setter from "&lt;Type&gt;.dll"; supplies the resources and the first
    ''' exported type that itmXML_Click instantiates.
    ''' </summary>
    Protected g_Assembly As System.Reflection.Assembly
    ''' <summary>
    ''' Set once in FenraVik_Load; in Edit mode Txt_TextChanged and txtSwitch_Click leave g_Changed
    ''' False, so closing never asks to save data.
    ''' </summary>
    Protected g_RunMode As RunAction
    ''' <summary>
    ''' Set by field edits in Run mode only; FormClosing asks to save data when it is True and
    ''' SaveData clears it.
    ''' </summary>
    Protected g_Changed As Boolean
    ''' <summary>
    ''' Set after any page or field dialog and after deleting a field; FormClosing offers to save
    ''' the definition only when no data change is pending.
    ''' </summary>
    Protected g_ChangeFormular As Boolean
    ''' <summary>
    ''' Second copy of the data read from the same source as _MainData, handed with it to the
    ''' exported form type in itmXML_Click.
    ''' </summary>
    Protected g_Original As XmlDocument
    ''' <summary>
    ''' Lets FenraVik_Shown run the first layout once.
    ''' </summary>
    Protected g_FirstActivated As Boolean
    Protected g_Graphics As Graphics
    ''' <summary>
    ''' Used only when g_OldVersion is False: gives the "main" definition string, the page images
    ''' and list sources by name.
    ''' </summary>
    Protected g_Resources As Resources.ResourceManager
    Protected g_StartResize As Boolean = False
    ''' <summary>
    ''' Re-entry guard for ResizeForm; FenraVik_Load also holds it True while pages are built.
    ''' </summary>
    Protected g_Resize As Boolean = False
    ''' <summary>
    ''' True while stored values are copied into controls, so CalculateValues and txtSwitch_Click do
    ''' nothing for each assignment.
    ''' </summary>
    Protected g_NoRecalculate As Boolean = False
    ''' <summary>
    ''' True for every multi-argument start: definitions and images are then read from files in the
    ''' forms folder and SaveData writes the data files back.
    ''' </summary>
    Protected g_OldVersion As Boolean = False
    ''' <summary>
    ''' Set when the data came from an existing XML file in HomeDir; SaveData then saves XML instead
    ''' of rewriting .pdu lines.
    ''' </summary>
    Protected g_OLDXml As Boolean = False
    ''' <summary>
    ''' Guard for txtSwitch_Click, whose own Text assignments raise TextChanged and would call it
    ''' again.
    ''' </summary>
    Protected g_SwitchAction As Boolean = False
    ''' <summary>
    ''' End point of a correction-mode drag, in the sender's client coordinates, set on mouse up.
    ''' </summary>
    Protected g_MousePosition As Point
    ''' <summary>
    ''' Start point of the drag, set on mouse down; MouseMoveHandler and MouseHandler both measure
    ''' from it.
    ''' </summary>
    Protected g_MouseStart As Point

    ''' <summary>
    ''' The field control last clicked in correction mode; itmOprava_Click and itmZruseni_Click act
    ''' on it.
    ''' </summary>
    Protected g_Ctrl As ctlGet

    ' Properties
    Protected _RidiciXML As String
    ''' <summary>
    ''' Definition: a Formular root with Title, PageWidth and PageHeight, Pages children with Id,
    ''' Title, ImageFull and ImageBlank, and Field children; Switch and InverseSwitch fields hold
    ''' Option children that carry the real layout.
    ''' </summary>
    Protected _MainXML As XmlDocument = Nothing
    Protected _MainData As XmlDocument = Nothing

    ''' <summary>
    ''' Field and page dialogs are created for one ShowDialog call and disposed straight after.
    ''' </summary>
    Protected _EditForms As frmChangeFieldParams
    Protected _PageForms As frmChangePageParams
    ''' <summary>
    ''' Replaced on every GeneratePDFiText call.
    ''' </summary>
    Protected Friend Pdf As clsPDF

    ' Path
    Private _CmdLines As String()
    Private _Folder As String
    Private _HomeDir As String = ""
    Private _StandardField As Color = Color.LemonChiffon
    Private _CheckField As Color = Color.LemonChiffon
    ''' <summary>
    ''' Set by itmPodklad_Click; after the loop it reflects the last page handled.
    ''' </summary>
    Private _IsBlankImage As Boolean = False
    Private _AdobeReader As String = Nothing
    ''' <summary>
    ''' Both sizes are the definition's PageWidth and PageHeight times 10; FormWidth is the divisor
    ''' of every screen scale factor.
    ''' </summary>
    Private _FormHeight As Integer
    Private _FormWidth As Integer

#Region " Properties "
    Public Property RidiciXML() As String
        Get
            Return _RidiciXML
        End Get
        Set(ByVal Value As String)
            ' Setting this property performs the whole single-argument load, so it must be set
            ' only after HomeDir.
            _RidiciXML = Value

            Dim l_FileSource As String

            ' Load main XML
            _MainData = New XmlDocument
            _MainData.XmlResolver = Nothing
            g_Original = New XmlDocument
            g_Original.XmlResolver = Nothing
            ' The data and its original copy are read separately from HomeDir, so later edits to
            ' _MainData leave g_Original as loaded.
            _MainData.Load(HomeDir & "\" & Value)
            g_Original.Load(HomeDir & "\" & Value)

            ' The data root's Type attribute names both the assembly file under CESTY.AppPath and
            ' the resource base name "<Type>.Resources".
            l_FileSource = _MainData.SelectSingleNode("Formular").Attributes("Type").Value
            ' Přenositelná verze
            Try
                ' A failed load is only reported in a message box; execution continues to the
                ' resource lookup below.
                Me.g_Assembly = System.Reflection.Assembly.LoadFrom(CESTY.AppPath & "\" & l_FileSource & ".dll")
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try

            ' Load resource
            g_Resources = New Resources.ResourceManager(l_FileSource & ".Resources", Me.g_Assembly)

            ' Load file 
            _MainXML = New XmlDocument
            ' The definition itself is the string resource "main" of that assembly.
            _MainXML.LoadXml(g_Resources.GetString("main"))

            ' Zjisti formátu formuláře 
            FormWidth = (_MainXML.SelectSingleNode("Formular").Attributes("PageWidth").Value * 10)
            FormHeight = (_MainXML.SelectSingleNode("Formular").Attributes("PageHeight").Value * 10)

            ' Overuj vystupni XML
            If _MainXML.SelectSingleNode("Formular").Attributes("OutXML") IsNot Nothing Then
                If IO.File.Exists(CESTY.Temp & Value & "\" & _MainXML.SelectSingleNode("Formular").Attributes("OutXML").Value & ".XML") Then
                    itmXML.Enabled = True
                Else
                    itmXML.Enabled = False
                End If
            Else
                itmXML.Enabled = False
            End If

        End Set
    End Property
    Public Property CmdLines() As String()
        Get
            Return _CmdLines
        End Get
        Set(ByVal Value As String())
            _CmdLines = Value
        End Set
    End Property
    Public Property Folder() As String
        Get
            Return _Folder
        End Get
        Set(ByVal Value As String)
            _Folder = Value
        End Set
    End Property
    Public Property HomeDir() As String
        Get
            Return _HomeDir
        End Get
        Set(ByVal Value As String)
            _HomeDir = Value
        End Set
    End Property
    Public Property StandardField() As Color
        Get
            Return _StandardField
        End Get
        Set(ByVal Value As Color)
            _StandardField = Value
        End Set
    End Property
    Public Property CheckField() As Color
        Get
            Return _CheckField
        End Get
        Set(ByVal Value As Color)
            _CheckField = Value
        End Set
    End Property
    Public Property IsBlankImage() As Boolean
        Get
            Return _IsBlankImage
        End Get
        Set(ByVal Value As Boolean)
            _IsBlankImage = Value
        End Set
    End Property
    Public Property AdobeReader() As String
        Get
            Return _AdobeReader
        End Get
        Set(ByVal Value As String)
            _AdobeReader = Value
        End Set
    End Property
    Public Property FormHeight() As Integer
        Get
            Return _FormHeight
        End Get
        Set(ByVal Value As Integer)
            _FormHeight = Value
        End Set
    End Property
    Public Property FormWidth() As Integer
        Get
            Return _FormWidth
        End Get
        Set(ByVal Value As Integer)
            _FormWidth = Value
        End Set
    End Property
#End Region

#Region " PDF Generator "
    ''' <summary>
    ''' Builds the PDF page by page: for each definition page, or only the page whose Id equals
    ''' p_Page, it starts a new PDF page after the first, draws the background image through a
    ''' temporary file and then prints each field's current control text. An empty p_Page prints all
    ''' pages, which is how the "all pages" print item's empty Tag works.
    ''' </summary>
    Public Sub GeneratePDFiText(Optional ByVal p_OutFile As String = "", Optional ByVal p_Page As String = "")
        Dim l_First As Boolean = True
        Dim l_Nodes As XmlNode
        Dim l_SubNodes As XmlNode

        ' Width and height are each divided by their own constant; for example PageWidth 210 gives
        ' about 595.0.
        Pdf = New clsPDF(New iTextSharp.text.Rectangle(CSng(_MainXML.SelectSingleNode("Formular").Attributes("PageWidth").Value / 0.35294), CSng(_MainXML.SelectSingleNode("Formular").Attributes("PageHeight").Value / 0.35273)))
        Pdf.Author = "Sample Forms"
        Pdf.Agenda = ""
        Pdf.Organisation = ""

        For Each l_Nodes In _MainXML.SelectNodes("Formular/Pages")
            If p_Page = "" OrElse l_Nodes.Attributes("Id").Value = p_Page Then
                ' NewPage is called only between printed pages, so the first page uses the page
                ' clsPDF was created with.
                If Not l_First Then
                    Pdf.NewPage()
                Else
                    l_First = False
                End If
                ' Natahni obrazek
                If System.IO.File.Exists(CESTY.Temp & "fenraviks_img.jpg") Then
                    System.IO.File.Delete(CESTY.Temp & "fenraviks_img.jpg")
                End If
                ' The item's text starts with "S" while blank backgrounds are on screen (see
                ' itmPodklad_Click), so the PDF uses the same background as the screen; a page
                ' without a blank image shows its full one there too.
                If itmPodklad.Text.StartsWith("S") AndAlso l_Nodes.Attributes("ImageBlank").Value <> "" Then
                    If g_OldVersion Then
                        System.IO.File.Copy(Application.CommonAppDataPath & "\..\forms\" & Folder & "\" & l_Nodes.Attributes("ImageBlank").Value, CESTY.Temp & "fenraviks_img.jpg")
                    Else
                        ' Resource images are written to the same temporary path, so PutImage
                        ' reads the background from one place in both modes.
                        CType(g_Resources.GetObject(l_Nodes.Attributes("ImageBlank").Value), Image).Save((CESTY.Temp & "fenraviks_img.jpg").Replace("\", "/"))
                    End If
                Else
                    If g_OldVersion Then
                        System.IO.File.Copy(Application.CommonAppDataPath & "\..\forms\" & Folder & "\" & l_Nodes.Attributes("ImageFull").Value, CESTY.Temp & "fenraviks_img.jpg")
                    Else
                        CType(g_Resources.GetObject(l_Nodes.Attributes("ImageFull").Value), Image).Save((CESTY.Temp & "fenraviks_img.jpg").Replace("\", "/"))
                    End If
                End If
                ' The image is placed from the file and the file is deleted right after, so the
                ' next page starts with no leftover.
                Pdf.PutImage(CESTY.Temp & "fenraviks_img.jpg")
                System.IO.File.Delete(CESTY.Temp & "fenraviks_img.jpg")

                ' Projdi všechny položky
                For Each l_SubNodes In l_Nodes.SelectNodes("Field")

                    ' A switch group prints each of its options through the option's own control;
                    ' Invisible fields are left out, and each control is found as TabControl, then
                    ' "Strana"+page Id, then "txt"+field Id.
                    If l_SubNodes.Attributes("Type").Value = "Switch" Or l_SubNodes.Attributes("Type").Value = "InverseSwitch" Then
                        For Each l_OptionNodes As XmlNode In l_SubNodes.SelectNodes("Option")
                            ' Konkrétní obrazek
                            GeneratePDFFieldiText(l_OptionNodes, Panel1.Controls("TabControl").Controls("Strana" & l_Nodes.Attributes("Id").Value).Controls("txt" & l_OptionNodes.Attributes("Id").Value))
                        Next
                    ElseIf l_SubNodes.Attributes("Type").Value <> "Invisible" Then
                        GeneratePDFFieldiText(l_SubNodes, Panel1.Controls("TabControl").Controls("Strana" & l_Nodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value))
                    End If
                Next

            End If
        Next

        Pdf.SavePDF(p_OutFile)

        l_First = True
    End Sub

    ''' <summary>
    ''' Prints one field or switch option into its rectangle, skipping it when a controlling field
    ''' disables it.
    ''' </summary>
    Private Sub GeneratePDFFieldiText(ByVal p_Nodes As XmlNode, ByVal p_Control As Object)
        Dim l_K As Integer
        Dim l_area As Rectangle
        Dim l_spacing As Integer
        Dim l_Value As String
        Dim l_Type As String
        Dim l_Color As Color
        Dim l_ctrl As ctlGet

        ' Option elements have no Type, so they are handled as switch parts.
        If p_Nodes.Attributes("Type") Is Nothing Then
            l_Type = "Switch"
        Else
            l_Type = p_Nodes.Attributes("Type").Value
        End If
        ' WhenField names a controlling field; the rule matches Txt_TextChanged: with a CheckBox
        ' controller the field prints only when the controller starts with "X", with a
        ' TransparentCheck controller only when it does not.
        If p_Nodes.Attributes("WhenField") IsNot Nothing Then
            Dim l_Pole As String
            l_Pole = p_Nodes.Attributes("WhenField").Value
            If l_Pole <> "" Then
                ' Controls.Find searches all nested controls; if none is named "txt"+WhenField,
                ' indexing the empty result throws.
                l_ctrl = CType(Me.Controls.Find("txt" & l_Pole, True)(0), ctlGet)

                If Not (l_ctrl.ControlType = ctlGet.MyControlType.TransparentCheck) And Not l_ctrl.Text.ToUpper.StartsWith("X") Or (l_ctrl.ControlType = ctlGet.MyControlType.TransparentCheck And l_ctrl.Text.ToUpper.StartsWith("X")) Then
                    Return
                End If
            End If
        End If

        Dim l_Align As Integer
        ' Alignment becomes 0 for left, 1 for center and 2 for right; a missing or unknown value
        ' prints left.
        If p_Nodes.Attributes("Alignment") Is Nothing Then
            l_Align = 0
        Else
            Select Case p_Nodes.Attributes("Alignment").Value
                Case "Right"
                    l_Align = 2
                Case "Center"
                    l_Align = 1
                Case Else
                    l_Align = 0
            End Select
        End If

        ' The rectangle stays in definition units and is widened by one unit.
        l_area = New Rectangle(Val(p_Nodes.Attributes("Left").Value), Val(p_Nodes.Attributes("Top").Value), Val(p_Nodes.Attributes("Width").Value) + 1, Val(p_Nodes.Attributes("Height").Value))
        l_spacing = CInt(Val(p_Nodes.Attributes("FontSpacing").Value))

        l_K = 0

        ' A DropDownBox prints its value rather than its displayed text, with Nothing printed as
        ' an empty string.
        If CType(p_Control, ctlGet).ControlType = ctlGet.MyControlType.DropDownBox Then
            l_Value = p_Control.value
            If l_Value Is Nothing Then l_Value = ""
        Else
            l_Value = p_Control.text
        End If

        ' l_K collects style bits for clsPDF.FontStyles; bold adds 1.
        If p_Nodes.Attributes("FontBold").Value = "1" Then
            l_K = l_K + 1
        End If

        ' Edit mode prints in opaque blue so sample values stand out from the form.
        If Me.g_RunMode = RunAction.Edit Then
            Pdf.PutTextArea(l_Value.Trim, l_area, New clsPDF.CurentlyFont(CInt(Val(p_Nodes.Attributes("FontSize").Value)), "Courier New", CType(l_K, clsPDF.FontStyles), Color.FromArgb(255, 0, 0, 255), l_spacing), l_Align, "", True)
        Else
            Pdf.PutTextArea(l_Value.Trim, l_area, New clsPDF.CurentlyFont(CInt(Val(p_Nodes.Attributes("FontSize").Value)), "Courier New", CType(l_K, clsPDF.FontStyles), l_Color, l_spacing), l_Align, "", True)
        End If
    End Sub
#End Region

#Region " Nový způsob kreslení "
    ''' <summary>
    ''' Recursively adds or removes the three drag handlers on every nested control except a
    ''' MenuStrip; itmOpravy_Click calls it with True and False in turn, keeping the handlers added
    ''' once.
    ''' </summary>
    Public Sub AddMouseHandler(ByVal p_Main As Control, ByVal p_Add As Boolean)
        Dim l_Control As Control
        For Each l_Control In p_Main.Controls
            ' Children are handled first, so clicks on a ctlGet's inner controls reach
            ' MouseHandler too.
            If l_Control.Controls.Count > 0 Then
                AddMouseHandler(l_Control, p_Add)
            End If
            If Not (TypeOf l_Control Is MenuStrip) Then
                If p_Add Then
                    AddHandler l_Control.MouseUp, AddressOf MouseHandler
                    AddHandler l_Control.MouseDown, AddressOf MouseDownHandler
                    AddHandler l_Control.MouseMove, AddressOf MouseMoveHandler
                Else
                    RemoveHandler l_Control.MouseUp, AddressOf MouseHandler
                    RemoveHandler l_Control.MouseDown, AddressOf MouseDownHandler
                    RemoveHandler l_Control.MouseMove, AddressOf MouseMoveHandler
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Records the drag start; when the press lands on anything other than a field control, the tab
    ''' control or the panel, usually the background picture, it adds a 4x4 "__NEW__" marker that
    ''' MouseMoveHandler stretches.
    ''' </summary>
    Private Sub MouseDownHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim l_Type As String
        Dim l_new As ctlNewField
        Dim l_Proc As Double

        g_MouseStart = e.Location

        l_Type = sender.GetType().Name
        If l_Type <> "ctlGet" AndAlso l_Type <> "TabControl" AndAlso l_Type <> "Panel" Then
            l_Proc = CType(TabControl.SelectedTab.Controls("imgPodklad"), PictureBox).Width / FormWidth
            l_new = New ctlNewField
            l_new.Name = "__NEW__"
            l_new.Size = New System.Drawing.Size(4, 4)
            ' The picture fills the tab, so its client coordinates can be used directly as tab
            ' coordinates.
            l_new.Location = New System.Drawing.Point(g_MouseStart.X, g_MouseStart.Y)
            l_new.Visible = True

            TabControl.SelectedTab.Controls.Add(l_new)
            l_new.BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' On mouse up it dispatches by the sender's type: a field control opens the field context
    ''' menu, the tab control opens the page dialog, the panel opens the form-wide dialog, and
    ''' anything else opens the new-field dialog for the dragged rectangle.
    ''' </summary>
    Private Sub MouseHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim l_DialogResult As DialogResult
        Dim l_cntPoint As Point
        Dim l_Type As String
        Dim l_Proc As Double
        Dim l_Pdl As PictureBox
        g_MousePosition = e.Location
        l_cntPoint = sender.PointToScreen(g_MousePosition)

        l_Type = sender.GetType.Name
        ' Inner controls are recognised by a type declared inside ctlGet, and GetContainerControl
        ' is cast back to the ctlGet holding them.
        If l_Type = "ctlGet" OrElse sender.GetType.DeclaringType IsNot Nothing AndAlso sender.GetType.DeclaringType.Name = "ctlGet" Then
            g_Ctrl = CType(CType(sender, System.Windows.Forms.Control).GetContainerControl, ctlGet)
            mnuNewAction.Show(l_cntPoint.X, l_cntPoint.Y)
        ElseIf l_Type = "TabControl" Then
            _PageForms = New frmChangePageParams
            _PageForms.SetValues(CType(sender, TabControl).SelectedTab, CType(_MainXML.SelectSingleNode("/Formular"), XmlElement), Application.CommonAppDataPath & "\..\forms\" & Folder & "\")
            l_DialogResult = _PageForms.ShowDialog(Me)
            _PageForms.Dispose()
            _PageForms = Nothing
            g_ChangeFormular = True
        ElseIf l_Type = "Panel" Then
            _PageForms = New frmChangePageParams
            _PageForms.SetValues(CType(_MainXML.SelectSingleNode("/Formular"), XmlElement), Application.CommonAppDataPath & "\..\forms\" & Folder & "\")
            l_DialogResult = _PageForms.ShowDialog(Me)
            _PageForms.Dispose()
            _PageForms = Nothing
            g_ChangeFormular = True
        Else
            l_Pdl = CType(TabControl.SelectedTab.Controls("imgPodklad"), PictureBox)

            ' Example: a picture 700 px wide with FormWidth 2100 gives 1/3, so a drag from
            ' (70,140) to (280,210) becomes (210,420) to (840,630) in definition units.
            l_Proc = l_Pdl.Width / FormWidth

            _EditForms = New frmChangeFieldParams()
            ' The page Id is the tab name without its six-character "Strana" prefix: "Strana3"
            ' gives "3".
            _EditForms.SetValues(TabControl.SelectedTab, CType(_MainXML.SelectSingleNode("/Formular/Pages[@Id='" & TabControl.SelectedTab.Name.Substring(6) & "']"), XmlElement), New Point(g_MouseStart.X / l_Proc, g_MouseStart.Y / l_Proc), New Point(g_MousePosition.X / l_Proc, g_MousePosition.Y / l_Proc))
            l_DialogResult = _EditForms.ShowDialog(Me)
            _EditForms.Dispose()
            _EditForms = Nothing
            g_ChangeFormular = True
        End If

        ' The marker is removed after every branch, whether or not a dialog was shown.
        If TabControl.SelectedTab.Controls.ContainsKey("__NEW__") Then TabControl.SelectedTab.Controls.RemoveByKey("__NEW__")
    End Sub
    ''' <summary>
    ''' Stretches the "__NEW__" marker while a drag is in progress; it does nothing when no marker
    ''' exists.
    ''' </summary>
    Private Sub MouseMoveHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim l_Position As Point
        Dim l_Proc As Double
        Dim l_Start As Point

        l_Position = New Point(e.Location.X, e.Location.Y)
        l_Start = New Point(g_MouseStart.X, g_MouseStart.Y)
        If TabControl.SelectedTab.Controls.ContainsKey("__NEW__") Then
            l_Proc = CType(TabControl.SelectedTab.Controls("imgPodklad"), PictureBox).Width / FormWidth
            With TabControl.SelectedTab.Controls("__NEW__")
                ' Min and Abs normalise the rectangle so dragging left or up works: start
                ' (100,100) and current (60,150) give location (60,100) and size (40,50).
                .Location = New Point(Math.Min(l_Position.X, l_Start.X), Math.Min(l_Position.Y, l_Start.Y))
                .Size = New Size(Math.Abs(l_Position.X - l_Start.X), Math.Abs(l_Position.Y - l_Start.Y))
            End With
        End If
    End Sub
#End Region

#Region " Parametry předané programu "
    ''' <summary>
    ''' Decides the start mode from the argument count: none cancels, exactly one goes through
    ''' RidiciXML, more than one reads or converts the definition and data files from the forms
    ''' folder.
    ''' </summary>
    Private Function GETPARAMS() As RunAction
        If Me.CmdLines.Length = 0 Then
            MessageBox.Show("Nelze spouštět samostatně!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return RunAction.Cancel

        ElseIf Me.CmdLines.Length > 1 Then
            ' Mam více formulářů k tisku a nebo editaci ?
            Dim l_EditMode As Boolean

            ' Typ spuštění
            l_EditMode = False

            ' "/Edit" is removed by shifting the array left and shrinking it, so index 0 is again
            ' the form title and index 1 the first page file: {"/Edit","A","A1.pdt"} becomes
            ' {"A","A1.pdt"}.
            If Me.CmdLines(0) = "/Edit" Then
                l_EditMode = True
                System.Array.Copy(Me.CmdLines, 1, Me.CmdLines, 0, Me.CmdLines.Length - 1)
                ReDim Preserve Me.CmdLines(Me.CmdLines.Length - 2)
            Else
                ' Without "/Edit" the edit menu is removed from the menu strip.
                Me.MainMenuStrip.Items.RemoveByKey("mnuEdit")
            End If

            ' Adresář kde hledat vstupní soubory
            Me.Folder = System.IO.Path.GetFileNameWithoutExtension(Me.CmdLines(1))
            ' GetDirectoryName of CommonAppDataPath and CommonAppDataPath & "\..\" used elsewhere
            ' both point at the same parent, where the forms folder lives.
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder) Then
                If Me.Folder.Substring(Me.Folder.Length - 1) > "9" And Not (System.IO.Path.GetExtension(Me.CmdLines(1)).ToUpper = ".XML") Then
                    Me.Folder = Me.Folder.Substring(0, Me.Folder.Length - 1)
                End If
            End If

            ' Není xml překonvertuj
            If System.IO.Path.GetExtension(Me.CmdLines(1)).ToUpper <> ".XML" AndAlso Not System.IO.File.Exists(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & Me.Folder & ".XML") Then
                Call Me.ConvertPdtToXml()

            Else
                ' Načti vzorový formulař do _MainXML
                _MainXML = New XmlDocument
                _MainXML.XmlResolver = Nothing

                If System.IO.File.Exists(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & Me.Folder & ".XML") Then
                    _MainXML.Load(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & Me.Folder & ".XML")
                Else
                    _MainXML.Load(System.IO.Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & Me.CmdLines(1))
                End If

                ' Zjisti formátu formuláře
                FormWidth = CInt(_MainXML.SelectSingleNode("Formular").Attributes("PageWidth").Value * 10)
                FormHeight = CInt(_MainXML.SelectSingleNode("Formular").Attributes("PageHeight").Value * 10)
            End If

            ' Převod z PDU do XML
            If System.IO.Path.GetExtension(Me.CmdLines(1)).ToUpper <> ".XML" OrElse Not System.IO.File.Exists(Me.HomeDir & "\" & Me.CmdLines(1)) Then
                Call Me.ConvertPdu(l_EditMode)

                ' Zjisti formátu formuláře 
                FormWidth = CInt(_MainXML.SelectSingleNode("Formular").Attributes("PageWidth").Value * 10)
                FormHeight = CInt(_MainXML.SelectSingleNode("Formular").Attributes("PageHeight").Value * 10)
            Else
                ' NACTI XML 
                _MainData = New XmlDocument
                _MainData.XmlResolver = Nothing
                _MainData.PreserveWhitespace = True
                g_Original = New XmlDocument
                g_Original.XmlResolver = Nothing
                _MainData.Load(Me.HomeDir & "\" & Me.CmdLines(1))
                g_Original.Load(Me.HomeDir & "\" & Me.CmdLines(1))
                g_OLDXml = True
            End If
            ' Set for every multi-argument start, including the XML one.
            g_OldVersion = True

            ' Vratim param tise/edit/run/edit
            Return CType(IIf(l_EditMode, RunAction.Edit, RunAction.Run), RunAction)
        Else
            ' mam pouze jeden formulář
            Me.RidiciXML = Me.CmdLines(0)
            g_OldVersion = False
            Return RunAction.Run
        End If
    End Function
#End Region

#Region " Nahraje subdirektář do FTP (spouští se v diskuznim fóru !) "
    ''' <summary>
    ''' Uploads one file in binary passive mode under the given subdirectory of a fixed server path,
    ''' keeping the file's own name; a trailing "/" is added to the subdirectory when missing.
    ''' </summary>
    Private Sub FTPUpload(ByVal p_SubDir As String, ByVal p_FileName As String)

        If Not p_SubDir.EndsWith("/") Then p_SubDir = p_SubDir + "/"
        Dim request As System.Net.FtpWebRequest = CType(System.Net.FtpWebRequest.Create("ftp://files.forms.example/www/download/" + p_SubDir + System.IO.Path.GetFileName(p_FileName)), System.Net.FtpWebRequest)
        request.Method = System.Net.WebRequestMethods.Ftp.UploadFile

        request.UseBinary = True
        request.KeepAlive = True
        request.UsePassive = True
        request.Proxy = Nothing
        request.Credentials = New System.Net.NetworkCredential("<ftp-user>", "<ftp-password>")

        Dim fi As New System.IO.FileInfo(p_FileName)

        ' The array holds 8193 bytes because VB bounds are inclusive; reads use at most 8192.
        Dim buff As Byte() = New Byte(8192) {}
        Dim fs As System.IO.FileStream = fi.OpenRead()
        Dim strm As System.IO.Stream = request.GetRequestStream()
        Dim contentLen As Integer = 0

        While True

            ' The loop ends when Read returns 0; the zero-byte write on that pass adds nothing.
            contentLen = fs.Read(buff, 0, 8192)
            strm.Write(buff, 0, contentLen)
            If contentLen = 0 Then Exit While

        End While

        strm.Flush()
        strm.Close()
        fs.Close()

        ' Getting the response completes the transfer, so server errors surface here as
        ' exceptions.
        Dim response As System.Net.FtpWebResponse = CType(request.GetResponse(), System.Net.FtpWebResponse)
        response.Close()
        request = Nothing

    End Sub
#End Region

#Region " Překonvertuje PDU na XML "
    ''' <summary>
    ''' Builds _MainData and g_Original as equal but separate documents, either from .pdu text files
    ''' in HomeDir, one value per line, or, in edit mode or when a file is missing, from sample
    ''' values sized to each field.
    ''' </summary>
    Private Sub ConvertPdu(ByVal p_Edit As Boolean)

        Dim l_Xml As New XmlDocument()
        Dim l_Root As XmlNode = l_Xml.CreateXmlDeclaration("1.0", "windows-1250", Nothing)
        Dim l_Fist As Boolean
        Dim l_pocet As Integer

        l_Fist = True
        l_Xml.AppendChild(l_Root)

        If System.IO.Path.GetExtension(Me.CmdLines(1)).ToUpper = ".XML" Then
            ' With an XML argument there is one data page per definition page; otherwise one per
            ' argument after the title.
            l_pocet = _MainXML.SelectNodes("/Formular/Pages").Count
        Else
            l_pocet = Me.CmdLines.GetUpperBound(0)
        End If

        For l_i As Integer = 1 To l_pocet
            Dim l_pole() As String
            Dim l_Atribut As XmlAttribute
            Dim l_Root1, l_Item, l_SubItem As XmlElement
            Dim l_msg As String
            Dim l_PageName As String

            ' Vloz Super Hlavičku
            If l_Fist Then
                ' The root gets only a Typ attribute taken from the title argument.
                AddNode(l_Xml, "", "Formular", New String(0, 1) {{"Typ", Me.CmdLines(0)}})
                l_Fist = False
            End If

            ' ****************************************
            ' Načti a parsuj data z PDU
            ' ****************************************

            If System.IO.Path.GetExtension(Me.CmdLines(1)).ToUpper = ".XML" Then
                ' With an XML argument the page file name is its base name plus the page Id, e.g.
                ' "form.xml" and page "2" give "form2"; otherwise each argument's base name is
                ' used.
                l_PageName = System.IO.Path.GetFileNameWithoutExtension(Me.CmdLines(1)) + _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value
            Else
                l_PageName = System.IO.Path.GetFileNameWithoutExtension(Me.CmdLines(l_i))
            End If

            If Not p_Edit AndAlso System.IO.File.Exists(Me.HomeDir() & "\" & l_PageName & ".pdu") Then

                ' Lines are read as code page 1250, and "|" inside a line becomes CRLF, which
                ' SaveData reverses.
                l_pole = System.IO.File.ReadAllLines(Me.HomeDir() & "\" & l_PageName & ".pdu", System.Text.Encoding.GetEncoding(1250))

                ' Vloz hlavičku záznamu
                AddNode(l_Xml, "Formular", "Pages",
                        New String(1, 1) {{"Id", _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value},
                                          {"FileName", Me.HomeDir() & "\" & l_PageName & ".pdu"}})

                For l_j As Integer = 0 To l_pole.GetUpperBound(0)

                    l_Item = l_Xml.CreateElement("Field")
                    l_Item.InnerText = l_pole(l_j).Replace("|", vbCrLf)
                    ' Pokud to nová verze doplní o systemové Id

                    l_Atribut = l_Xml.CreateAttribute("Id")

                    ' Line index j maps to SecId "Form_<j+1>" (index 4 to "Form_5"); an Option
                    ' match wins over a Field match, and a line with no match is dropped.
                    If _MainXML.SelectSingleNode("/Formular/Pages[@Id='" & _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value & "']/Field/Option[@SecId='Form_" & (l_j + 1).ToString & "']") IsNot Nothing Then
                        l_Item.Attributes.Append(l_Atribut).Value = _MainXML.SelectSingleNode("/Formular/Pages[@Id='" & _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value & "']/Field/Option[@SecId='Form_" & (l_j + 1).ToString & "']").Attributes("Id").Value
                        l_Xml.SelectSingleNode("/Formular/Pages[@Id='" & _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value & "']").AppendChild(l_Item)
                    ElseIf _MainXML.SelectSingleNode("/Formular/Pages[@Id='" & _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value & "']/Field[@SecId='Form_" & (l_j + 1).ToString & "']") IsNot Nothing Then
                        l_Item.Attributes.Append(l_Atribut).Value = _MainXML.SelectSingleNode("/Formular/Pages[@Id='" & _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value & "']/Field[@SecId='Form_" & (l_j + 1).ToString & "']").Attributes("Id").Value
                        l_Xml.SelectSingleNode("/Formular/Pages[@Id='" & _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value & "']").AppendChild(l_Item)
                    End If

                Next

            Else

                ' Vloz hlavičku záznamu
                l_Root1 = AddNode(l_Xml, "Formular", "Pages",
                        New String(1, 1) {{"Id", _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value},
                                          {"FileName", System.Windows.Forms.Application.StartupPath & "\" & l_PageName & ".pdu"}})

                ' Sample values make every field show content of its full length so the layout can
                ' be checked.
                For Each l_Item In _MainXML.SelectNodes("/Formular/Pages[@Id='" & _MainXML.SelectNodes("/Formular/Pages")(l_i - 1).Attributes("Id").Value & "']/Field")
                    Dim l_vysledek As Integer

                    ' The first option of a switch group is filled and the rest are cleared; an
                    ' InverseSwitch uses the opposite characters, so in both cases exactly one
                    ' option reads as chosen.
                    If l_Item.Attributes("Type").Value = "Switch" Or l_Item.Attributes("Type").Value = "InverseSwitch" Then
                        Dim l_FirtOneItem As Boolean = True
                        For Each l_Option In l_Item.SelectNodes("Option")

                            l_SubItem = Me.AddNode(l_Root1, "Field",
                                        New String(0, 1) {{"Id", CStr(l_Option.Attributes("Id").Value)}})

                            If l_FirtOneItem = True Then
                                l_FirtOneItem = False
                                l_SubItem.InnerText = StrDup(Integer.Parse(l_Option.Attributes("MaxChars").Value), IIf(l_Item.Attributes("Type").Value = "Switch", "X", " "))
                            Else

                                ' Later options without MaxChars get a single character.
                                If l_Option.Attributes("MaxChars") Is Nothing Then
                                    l_SubItem.InnerText = CType(IIf(l_Item.Attributes("Type").Value = "Switch", " ", "X"), String)
                                Else
                                    l_SubItem.InnerText = StrDup(Integer.Parse(l_Option.Attributes("MaxChars").Value), IIf(l_Item.Attributes("Type").Value = "Switch", " ", "X"))
                                End If

                            End If
                        Next
                        Continue For
                    End If

                    l_SubItem = Me.AddNode(l_Root1, "Field",
                                New String(0, 1) {{"Id", l_Item.Attributes("Id").Value}})

                    l_msg = l_Item.Attributes("Type").Value
                    Select Case l_msg
                        Case "Digits" 'ok
                            ' "1234567890" repeated 50 times gives 500 characters, cut to
                            ' MaxChars: MaxChars 12 gives "123456789012".
                            l_SubItem.InnerText = (String.Join("", System.Linq.Enumerable.Repeat(Of String)("1234567890", 50))).Substring(0, Val(l_Item.Attributes("MaxChars").Value))

                        Case "Text" 'ok
                            l_SubItem.InnerText = (String.Join("", System.Linq.Enumerable.Repeat(Of String)("123456789a", 50))).Substring(0, Val(l_Item.Attributes("MaxChars").Value))

                        Case "EditBox"
                            ' EditBox and ReadOnly samples come from 3000 characters with a space
                            ' every tenth, so multi-line boxes can wrap.
                            l_SubItem.InnerText = (String.Join("", System.Linq.Enumerable.Repeat(Of String)("123456789 ", 300))).Substring(0, Val(l_Item.Attributes("MaxChars").Value))

                        Case "Check"
                            l_SubItem.InnerText = StrDup(Integer.Parse(l_Item.Attributes("MaxChars").Value), "X")

                        Case "Numeric"
                            l_vysledek = Integer.Parse(l_Item.Attributes("Precision").Value)
                            ' A "1" followed by zeros leaves room for the separator and decimals:
                            ' MaxChars 10 with Precision 2 gives "1000000", seven digits plus
                            ' three.
                            l_SubItem.InnerText = "1" + StrDup(Integer.Parse(l_Item.Attributes("MaxChars").Value) - IIf(l_vysledek > 0, l_vysledek + 2, 1), "0")

                        Case "Date"
                            ' Field types not listed here get an empty Field element.
                            l_SubItem.InnerText = Now.ToString

                        Case "ReadOnly"
                            l_SubItem.InnerText = (String.Join("", System.Linq.Enumerable.Repeat(Of String)("123456789 ", 300))).Substring(0, Val(l_Item.Attributes("MaxChars").Value))

                    End Select
                Next

            End If
        Next
        '**** XML Z POLOZKY AKTIVNI ***
        _MainData = New XmlDocument
        g_Original = New XmlDocument
        _MainData.LoadXml(l_Xml.InnerXml)
        g_Original.LoadXml(l_Xml.InnerXml)

    End Sub
#End Region

#Region " Překonvertuje PDT na XML "
    ''' <summary>
    ''' Builds _MainXML from the comma-separated .pdt files in the forms folder, one per argument
    ''' after the title: the first line is a page header whose last column is the background image,
    ''' and every further line describes one field by fixed column positions.
    ''' </summary>
    Private Sub ConvertPdtToXml()

        Dim l_Pole() As String
        Dim l_Xml As New XmlDocument()
        Dim l_Root As XmlNode = l_Xml.CreateXmlDeclaration("1.0", "windows-1250", Nothing)
        Dim l_Fist As Boolean
        Dim l_PoleField As New System.Collections.Generic.List(Of String)


        l_Fist = True
        l_Xml.AppendChild(l_Root)

        For l_i As Integer = 1 To Me.CmdLines.GetUpperBound(0)
            Dim l_Adress() As String
            Dim l_Radek() As String
            Dim l_FileImage As String
            Dim l_FileBlank As String

            ' ****************************************
            ' Načti a parsuj data z PDT
            ' ****************************************

            l_Pole = System.IO.File.ReadAllLines(System.Windows.Forms.Application.CommonAppDataPath & "\..\forms\" & Me.Folder & "\" & Me.CmdLines(l_i))
            l_Adress = l_Pole(0).Split(CChar(","))
            ' The image name is the last header column with "{{" and "}}" removed and any
            ' directory dropped; a file named "_" plus that name in the folder becomes the blank
            ' background.
            l_FileImage = System.IO.Path.GetFileName(l_Adress(l_Adress.GetUpperBound(0)).Replace("{{", "").Replace("}}", ""))
            l_FileBlank = ""
            If System.IO.File.Exists(System.Windows.Forms.Application.CommonAppDataPath & "\..\forms\" & Me.Folder & "\_" & l_FileImage) Then
                l_FileBlank = "_" & l_FileImage
            End If

            ' Vloz Super Hlavičku
            If l_Fist Then
                ' Only the first file sets the root: PageHeight and PageWidth are header columns 4
                ' and 3 truncated by Int, so "210.5" gives "210".
                AddNode(l_Xml, "", "Formular", New String(2, 1) {{"Title", Me.CmdLines(0)}, {"PageHeight", Int(l_Adress(4)).ToString}, {"PageWidth", Int(l_Adress(3)).ToString}})
                l_Fist = False
            End If

            ' Vloz hlavičku záznamu
            AddNode(l_Xml, "Formular", "Pages",
                    New String(3, 1) {{"Id", l_i.ToString},
                                        {"Title", "Strana " & l_i.ToString},
                                        {"ImageFull", l_FileImage},
                                        {"ImageBlank", l_FileBlank}})

            For l_j As Integer = 1 To l_Pole.GetUpperBound(0)
                Dim l_NewTyp As String
                Dim l_sId As String

                ' Blank lines are skipped but still counted, so SecId "Form_<n>" stays the field's
                ' line number, which ConvertPdu and SaveData use to find .pdu lines.
                If l_Pole(l_j).Trim = "" Then Continue For

                l_Radek = l_Pole(l_j).Split(CChar(","))

                l_sId = "FORM_" & l_Radek(0).ToString

                ' Column 25 starting with "[[" makes a Calculate field; a leading ">" wraps the
                ' parsed expression in max(0, ...).
                If l_Radek(25).StartsWith("[[") Or l_Radek(25).StartsWith(">[[") Then
                    ' *******************************************************************
                    ' Celkova musi vratit pocet polozek k pripadenim do inni tabulky
                    ' *******************************************************************
                    Dim l_Expr As String

                    l_Expr = l_Radek(25).Replace("[[", "").Replace("]]", "")

                    If l_Expr.StartsWith(">") Then
                        l_Expr = "max(0," & Me.OldParse(l_Expr.Substring(1)) & ")"
                    Else
                        l_Expr = Me.OldParse(l_Expr)
                    End If

                    ' Columns 1 to 4 are position and size scaled by OldToNewSize, 15 "T" means
                    ' bold, 14 is halved and truncated for the font size (21 gives 10), 20 is
                    ' spacing and 21 MaxChars.
                    Me.AddNode(l_Xml, "/Formular/Pages[@Id='" & l_i.ToString & "']", "Field", _
                                New String(12, 1) {{"Type", "Calculate"},
                                                   {"Id", l_sId},
                                                   {"SecId", "Form_" & l_j.ToString},
                                                   {"Left", Me.OldToNewSize(l_Radek(1))},
                                                   {"Top", Me.OldToNewSize(l_Radek(2))},
                                                   {"Width", Me.OldToNewSize(l_Radek(3))},
                                                   {"Height", Me.OldToNewSize(l_Radek(4))},
                                                   {"FontBold", CType(IIf(l_Radek(15) = "T", "1", "0"), String)},
                                                   {"FontSize", Int(Val(l_Radek(14)) / 2).ToString},
                                                   {"FontSpacing", Me.OldToNewSize(l_Radek(20))},
                                                   {"MaxChars", l_Radek(21)},
                                                   {"Precision", "2"},
                                                   {"Expresion", l_Expr}})
                ElseIf CDbl(l_Radek(22)) = 3 Then
                    ' *******************************************************************
                    ' Jedno EditBox
                    ' *******************************************************************
                    Me.AddNode(l_Xml, "/Formular/Pages[@Id='" & l_i.ToString & "']", "Field", _
                                            New String(10, 1) {{"Type", "Check"},
                                                               {"Id", l_sId},
                                                               {"SecId", "Form_" & l_j.ToString},
                                                               {"Left", Me.OldToNewSize(l_Radek(1))},
                                                               {"Top", Me.OldToNewSize(l_Radek(2))},
                                                               {"Width", Me.OldToNewSize(l_Radek(3))},
                                                               {"Height", Me.OldToNewSize(l_Radek(4))},
                                                               {"FontBold", CType(IIf(l_Radek(15) = "T", "1", "0"), String)},
                                                               {"FontSize", Int(Val(l_Radek(14)) / 2).ToString},
                                                               {"FontSpacing", Me.OldToNewSize(l_Radek(20))},
                                                               {"MaxChars", l_Radek(21)}})

                ElseIf CDbl(l_Radek(22)) = 4 Then
                    ' *******************************************************************
                    ' Vice EditBoxu
                    ' *******************************************************************
                    Dim l_Code() As String
                    Dim l_kod As Integer
                    Dim l_Altn As String
                    Dim l_i0 As Integer

                    ' Column 22 equal to 4 makes an option of a switch group; column 23 lists the
                    ' group's codes separated by ";" or, after a leading "|", by "|" for an
                    ' InverseSwitch.
                    l_NewTyp = "Switch"
                    If l_Radek(23).StartsWith(";") Then
                        l_Code = l_Radek(23).Substring(1).Split(CChar(";"))
                    ElseIf l_Radek(23).StartsWith("|") Then
                        l_Code = l_Radek(23).Substring(1).Split(CChar("|"))
                        l_NewTyp = "InverseSwitch"
                    Else
                        l_Code = l_Radek(23).Split(CChar(";"))
                    End If

                    For l_i0 = 0 To UBound(l_Code)
                        ' Codes are right-aligned to three characters so string sorting puts them
                        ' in numeric order: "7" becomes "  7" and "12" becomes " 12".
                        l_Code(l_i0) = ("   " & l_Code(l_i0)).Substring(l_Code(l_i0).Length)
                    Next
                    System.Array.Sort(l_Code)
                    For l_i0 = 0 To UBound(l_Code)
                        l_Code(l_i0) = l_Code(l_i0).Trim
                    Next

                    ' The group is named after its lowest code, so every member gets the same
                    ' name: codes "12;7;9" on field 9 sort to 7,9,12 and, as 7 is below 9, name
                    ' "_FORM_7"; field 7 itself also gets "_FORM_7".
                    l_kod = CInt(Val(l_Code(0)))
                    If l_kod < CDbl(l_Radek(0)) Then
                        l_Altn = "_FORM_" & l_Code(0)
                    Else
                        l_Altn = "_" & l_sId
                    End If

                    ' l_PoleField spans all files, so a group element is created the first time
                    ' its name appears.
                    If Not l_PoleField.Contains(l_Altn) Then
                        Me.AddNode(l_Xml, "/Formular/Pages[@Id='" & l_i.ToString & "']", "Field",
                                    New String(1, 1) {{"Type", l_NewTyp},
                                                      {"Id", l_Altn}})
                        l_PoleField.Add(l_Altn)
                    End If

                    Me.AddNode(l_Xml, "/Formular/Pages[@Id='" & l_i.ToString & "']/Field[@Id='" & l_Altn & "']", "Option",
                                New String(11, 1) {{"Type", "Check"},
                                                   {"Id", l_sId},
                                                   {"SecId", "Form_" & l_j.ToString},
                                                   {"Left", Me.OldToNewSize(l_Radek(1))},
                                                   {"Top", Me.OldToNewSize(l_Radek(2))},
                                                   {"Width", Me.OldToNewSize(l_Radek(3))},
                                                   {"Height", Me.OldToNewSize(l_Radek(4))},
                                                   {"FontBold", CType(IIf(l_Radek(15) = "T", "1", "0"), String)},
                                                   {"FontSize", Int(Val(l_Radek(14)) / 2).ToString},
                                                   {"FontSpacing", Me.OldToNewSize(l_Radek(20))},
                                                   {"MaxChars", l_Radek(21)},
                                                   {"Inverse", CType(IIf(l_NewTyp = "Switch", "0", "1"), String)}})

                Else
                    ' *******************************************************************
                    ' Obycejna POLOZKA
                    ' *******************************************************************
                    Dim l_NewType As String = Nothing
                    Dim l_MaxChar As String = Nothing
                    Dim l_NumRows As Integer = 1
                    Dim l_Precision As String = Nothing

                    ' Column 24 picks the type: "1" Text (EditBox when column 19 gives more than
                    ' one row), "2" Numeric with precision 2, "4" and "5" Date, anything else
                    ' Digits.
                    If l_Radek(24) = "1" Then
                        l_NewType = "Text"
                        ' l_MaxChar carries the Alignment value taken from column 18: "0" Left,
                        ' "1" Center, anything else Right.
                        l_MaxChar = CType(IIf(l_Radek(18) = "0", "Left", IIf(l_Radek(18) = "1", "Center", "Right")), String)
                        l_NumRows = CInt(Math.Max(1, Val(l_Radek(19))))
                        If l_NumRows > 1 Then l_NewType = "EditBox"

                    ElseIf l_Radek(24) = "2" Then
                        l_NewType = "Numeric"
                        l_Precision = CType(2, String)
                    ElseIf l_Radek(24) = "4" Then
                        l_NewType = "Date"
                    ElseIf l_Radek(24) = "5" Then
                        l_NewType = "Date"
                    Else
                        l_NewType = "Digits"
                        l_MaxChar = CType(IIf(l_Radek(18) = "0", "Left", IIf(l_Radek(18) = "1", "Center", "Right")), String)
                    End If

                    Me.AddNode(l_Xml, "/Formular/Pages[@Id='" & l_i.ToString & "']", "Field",
                                New String(13, 1) {{"Type", l_NewType},
                                                   {"Id", l_sId},
                                                   {"SecId", "Form_" & l_j.ToString},
                                                   {"Left", Me.OldToNewSize(l_Radek(1))},
                                                   {"Top", Me.OldToNewSize(l_Radek(2))},
                                                   {"Width", Me.OldToNewSize(l_Radek(3))},
                                                   {"Height", Me.OldToNewSize(l_Radek(4))},
                                                   {"FontBold", CType(IIf(l_Radek(15) = "T", "1", "0"), String)},
                                                   {"FontSize", Int(Val(l_Radek(14)) / 2).ToString},
                                                   {"FontSpacing", Me.OldToNewSize(l_Radek(20))},
                                                   {"MaxChars", l_Radek(21)},
                                                   {"Alignment", l_MaxChar},
                                                   {"NumRows", CType(l_NumRows, String)},
                                                   {"Precision", l_Precision}})

                End If

            Next l_j
        Next l_i

        ' The built document is reparsed into a fresh _MainXML.
        _MainXML = New XmlDocument
        _MainXML.LoadXml(l_Xml.InnerXml)

    End Sub

    ''' <summary>
    ''' Multiplies by 10; Val always reads "." as the decimal point, and going through Decimal drops
    ''' the double's rounding noise, so "12.3" gives "123".
    ''' </summary>
    Private Function OldToNewSize(ByVal p_Old As String) As String
        Return ((CDec(Val(p_Old) * 10)).ToString)
    End Function

    ''' <summary>
    ''' Rewrites a digits-and-operators expression into control names: "3+4*5" keeps "+* " as
    ''' operators (the trailing space pads the last operand), splits into 3, 4 and 5, and yields
    ''' "txtFORM_3+txtFORM_4*txtFORM_5".
    ''' </summary>
    Private Function OldParse(ByVal p_Expr As String) As String
        Dim l_Result As String = ""
        Dim l_Garbage As String
        Dim l_Array() As String
        Dim l_index As Integer

        l_Garbage = (p_Expr.Replace("0", "").Replace("1", "").Replace("2", "").Replace("3", "").Replace("4", "").Replace("5", "").Replace("6", "").Replace("7", "").Replace("8", "").Replace("9", "") & " ")

        ' Every operator becomes "+" for splitting only; the real operators are reattached from
        ' l_Garbage by position.
        l_Array = p_Expr.Replace("-", "+").Replace("*", "+").Replace("/", "+").Split(CChar("+"))
        For l_index = 0 To UBound(l_Array)
            l_Result = l_Result & "txtFORM_" & l_Array(l_index) & l_Garbage.Substring(l_index, 1).Trim
        Next

        Return l_Result
    End Function

    ''' <summary>
    ''' Appends a new child element to p_Doc with one attribute per row of p_Values, where column 0
    ''' is the name and column 1 the value, and returns it.
    ''' </summary>
    Private Function AddNode(ByRef p_Doc As XmlElement, ByVal p_Key As String, ByVal p_Values As String(,)) As XmlElement
        Dim l_SubItem1 As XmlElement = p_Doc.OwnerDocument.CreateElement(p_Key)
        Dim l_Atribut As XmlAttribute
        Dim l_j As Long

        For l_j = 0 To p_Values.GetLength(0) - 1
            l_Atribut = p_Doc.OwnerDocument.CreateAttribute(p_Values(l_j, 0))
            l_SubItem1.Attributes.Append(l_Atribut).Value = p_Values(l_j, 1)
        Next
        p_Doc.AppendChild(l_SubItem1)

        Return l_SubItem1
    End Function
    ''' <summary>
    ''' Same as the element overload, but the parent is found by the XPath in p_Master (first
    ''' match); an empty p_Master appends to the document itself, which is how the root is made.
    ''' </summary>
    Private Function AddNode(ByRef p_Doc As XmlDocument, ByVal p_Master As String, ByVal p_Key As String, ByVal p_Values As String(,)) As XmlElement
        Dim l_SubItem1 As XmlElement = p_Doc.CreateElement(p_Key)
        Dim l_Atribut As XmlAttribute
        Dim l_j As Long

        For l_j = 0 To p_Values.GetLength(0) - 1
            l_Atribut = p_Doc.CreateAttribute(p_Values(l_j, 0))
            l_SubItem1.Attributes.Append(l_Atribut).Value = p_Values(l_j, 1)
        Next
        If p_Master = "" Then
            p_Doc.AppendChild(l_SubItem1)
        Else
            p_Doc.SelectSingleNode(p_Master).AppendChild(l_SubItem1)
        End If

        Return l_SubItem1
    End Function
#End Region

#Region " Zruseni/Konec programu "
    ''' <summary>
    ''' Unless the start was cancelled, writes HomeDir\file.pdf on every close attempt, then asks
    ''' about pending data changes, else about definition changes, else for confirmation; Cancel or
    ''' No keeps the form open. On Windows shutdown nothing is asked or saved.
    ''' </summary>
    Private Sub FenraVik_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim l_DialogResult As DialogResult

        ' A start that Load cancelled has no form to write or ask about.
        If Me.g_RunMode = RunAction.Cancel Then Return

        GeneratePDFiText(Me.HomeDir & "\file.pdf")

        If e.CloseReason <> CloseReason.WindowsShutDown Then
            If Me.g_Changed Then
                l_DialogResult = MessageBox.Show("Uložit data ?", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If l_DialogResult = DialogResult.Cancel Then
                    e.Cancel = True
                ElseIf l_DialogResult = DialogResult.Yes Then
                    Me.SaveData()
                End If
            ElseIf g_ChangeFormular Then
                l_DialogResult = MessageBox.Show("Uložit formulář ?", Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If l_DialogResult = DialogResult.Cancel Then
                    e.Cancel = True
                ElseIf l_DialogResult = DialogResult.Yes Then
                    ' The definition goes back to "<Folder>.xml" in the forms folder, where
                    ' GETPARAMS looks for it next time.
                    _MainXML.Save(Application.CommonAppDataPath & "\..\forms\" & Folder & "\" & Folder & ".xml")
                End If
            Else
                l_DialogResult = MessageBox.Show("Opravdu skončit ?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If l_DialogResult = DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        End If

    End Sub
#End Region


#Region " FenraVik "
    ''' <summary>
    ''' Sets a "." decimal culture, resolves HomeDir, runs GETPARAMS, then builds every page, copies
    ''' stored values into the controls and recalculates before the first layout.
    ''' </summary>
    Private Sub FenraVik_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim l_Format As System.Globalization.CultureInfo

        ' The clone with "." as decimal separator makes implicit string conversions of definition
        ' attributes and Decimal.TryParse of field texts independent of the system locale.
        l_Format = CType(System.Threading.Thread.CurrentThread.CurrentCulture.Clone, Globalization.CultureInfo)
        l_Format.NumberFormat.NumberDecimalSeparator = "."
        System.Threading.Thread.CurrentThread.CurrentCulture = l_Format

        ' An EkoSoftDir environment variable overrides the application folder as HomeDir.
        Me.HomeDir = Environment.GetEnvironmentVariable("EkoSoftDir")

        If Me.HomeDir = "" Then
            Me.HomeDir = Application.StartupPath
        End If

        Me.g_RunMode = Me.GETPARAMS
        ' Closing from Load raises FormClosing, which returns early for Cancel.
        If Me.g_RunMode = RunAction.Cancel Then
            Me.Close()
            Return
        End If

        g_Graphics = Me.CreateGraphics
        g_FirstActivated = True

        Me.Text = _MainXML.SelectSingleNode("Formular").Attributes("Title").Value

        ' Nemam zadnou stranu ? Musi jit do menu přidat jedno ÚPLNĚ nové pole
        If (g_RunMode = RunAction.Edit) AndAlso (_MainXML.SelectNodes("Formular/Pages").Count = 0) Then
            Dim l_Page As New frmChangePageParams()
        End If

        ' The "all pages" item has an empty Tag, which itmTISK_Click passes on and
        ' GeneratePDFiText treats as every page.
        If _MainXML.SelectNodes("Formular/Pages").Count > 1 Then
            Dim l_mnu As ToolStripMenuItem = New ToolStripMenuItem()
            l_mnu.Name = "itmStranaAll"
            l_mnu.Text = "Všechny strany"
            l_mnu.Tag = ""
            Me.itmTISK.DropDownItems.Add(l_mnu)
            AddHandler Me.itmTISK.DropDownItems(l_mnu.Name).Click, AddressOf itmTISK_Click

        End If


        ' g_Resize stays True while pages are built so resize events from the images cannot lay
        ' out half-built pages; FenraVik_Shown does the first layout.
        Me.g_Resize = True


        Dim l_Nodes, l_MasterNodes, l_SubNodes As XmlNode

        ' The designer's placeholder page is removed before the real pages come: under Mono the
        ' page selected after removing it would not show.
        Me.TabControl.TabPages.RemoveByKey("TabPage1")
        For Each l_Nodes In _MainXML.SelectNodes("Formular/Pages")
            Me.AddPage(CType(l_Nodes, XmlElement))
        Next l_Nodes

        ' Values are matched to controls by page and field Id; fields without a control are
        ' skipped and exceptions are ignored so one bad entry does not stop the load.
        If Not _MainData Is Nothing Then
            For Each l_MasterNodes In _MainData.SelectNodes("Formular/Pages")
                Me.g_NoRecalculate = True

                For Each l_SubNodes In l_MasterNodes.SelectNodes("Field")
                    Try
                        If Panel1.Controls("TabControl").Controls("Strana" & l_MasterNodes.Attributes("Id").Value).Controls.ContainsKey("txt" & l_SubNodes.Attributes("Id").Value) Then

                            ' DropDownBox values are assigned through a ctlGet reference, the
                            ' others through the plain Control reference.
                            If CType(Panel1.Controls("TabControl").Controls("Strana" & l_MasterNodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value), ctlGet).ControlType = ctlGet.MyControlType.DropDownBox Then
                                CType(Panel1.Controls("TabControl").Controls("Strana" & l_MasterNodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value), ctlGet).Text = l_SubNodes.InnerText
                            Else
                                Panel1.Controls("TabControl").Controls("Strana" & l_MasterNodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value).Text = l_SubNodes.InnerText
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                Next

                Me.g_NoRecalculate = False
            Next
        End If

        ' One full recalculation after all values are in, since each per-assignment recalculation
        ' was suppressed.
        Me.CalculateValues()

        ' Copying values fired TextChanged, so both flags are reset to report only user changes.
        Me.g_Changed = False
        Me.g_ChangeFormular = False

        ' Náhled podkladu
        If Me.itmPodklad.Enabled Then Me.itmPodklad.PerformClick()

        Me.g_Resize = False
        Me.TopMost = False

    End Sub
    ''' <summary>
    ''' Adds a print item and a navigation item for the page, both with the page Id as Tag, and
    ''' makes sure _MainData has a Pages element for it so SaveField can find one.
    ''' </summary>
    Private Sub AddMenuItems(ByVal p_Nodes As XmlElement)
        Dim l_mnu As ToolStripMenuItem

        l_mnu = New ToolStripMenuItem()
        l_mnu.Name = "itmStrana" & p_Nodes.Attributes("Id").Value
        l_mnu.Text = p_Nodes.Attributes("Title").Value
        l_mnu.Tag = p_Nodes.Attributes("Id").Value
        Me.itmTISK.DropDownItems.Add(l_mnu)
        ' The handler is attached by looking the new item up by name in the collection.
        AddHandler Me.itmTISK.DropDownItems(l_mnu.Name).Click, AddressOf itmTISK_Click

        l_mnu = New ToolStripMenuItem()
        l_mnu.Name = "itmShowStrana" & p_Nodes.Attributes("Id").Value
        l_mnu.Text = p_Nodes.Attributes("Title").Value
        l_mnu.Tag = p_Nodes.Attributes("Id").Value
        Me.mnuFormular.DropDownItems.Add(l_mnu)
        AddHandler Me.mnuFormular.DropDownItems(l_mnu.Name).Click, AddressOf itmStrana_Click

        If _MainData.SelectSingleNode("Formular/Pages[@Id='" & p_Nodes.Attributes("Id").Value & "']") Is Nothing Then
            Me.AddNode(CType(_MainData.SelectSingleNode("/Formular"), XmlElement), "Pages", New String(0, 1) {{"Id", p_Nodes.Attributes("Id").Value}})
        End If
    End Sub
    ''' <summary>
    ''' Adds a tab named "Strana"+Id holding a picture named "imgPodklad" that fills it, creates the
    ''' page's field controls and menu items, then sends the picture to the back so the fields draw
    ''' on top.
    ''' </summary>
    Public Sub AddPage(ByVal p_Nodes As XmlElement)
        Dim tab As System.Windows.Forms.TabPage
        Dim img As PictureBox
        Dim l_SubNodes As XmlNode


        ' Obrazek jako zaklad
        tab = New System.Windows.Forms.TabPage()
        Me.TabControl.TabPages.Add(tab)
        tab.Text = p_Nodes.Attributes("Title").Value
        tab.Name = "Strana" & p_Nodes.Attributes("Id").Value

        img = New PictureBox()
        img.Dock = DockStyle.Fill

        If g_OldVersion Then
            ' File-based pages load the image from the forms folder, appending ".JPG" when the
            ' name has no extension.
            img.Load(Path.GetDirectoryName(Application.CommonAppDataPath) & "/forms/" & Me.Folder & "/" & p_Nodes.Attributes("ImageFull").Value & IIf(System.IO.Path.HasExtension(p_Nodes.Attributes("ImageFull").Value), "", ".JPG"))
        Else
            img.Image = CType(g_Resources.GetObject(p_Nodes.Attributes("ImageFull").Value), Image)
        End If

        ' The background toggle is enabled when at least one page has a blank image.
        If p_Nodes.Attributes("ImageBlank").Value <> "" Then
            Me.itmPodklad.Enabled = True
        End If

        img.SizeMode = PictureBoxSizeMode.StretchImage
        img.Name = "imgPodklad"

        ' Every picture resize restarts the resize timer through ImgResize.
        AddHandler img.Resize, AddressOf ImgResize
        tab.Controls.Add(img)

        For Each l_SubNodes In p_Nodes.SelectNodes("Field")
            Me.AddField(tab, CType(l_SubNodes, XmlElement))
        Next
        ' Pridej menu
        Me.AddMenuItems(p_Nodes)

        img.SendToBack()
    End Sub
    ''' <summary>
    ''' Creates one ctlGet for a switch option, named "txt"+option Id with the option element as
    ''' Tag, centred and hand-cursored like a check box.
    ''' </summary>
    Public Sub AddSwitchField(ByVal p_Page As System.Windows.Forms.TabPage, ByVal p_Option As XmlElement, ByVal p_Type As MyControlType)
        Dim l_Ctrl As ctlGet = New ctlGet

        l_Ctrl.FormWidth = Me.FormWidth
        l_Ctrl.ControlType = p_Type
        l_Ctrl.Name = "txt" & p_Option.Attributes("Id").Value
        l_Ctrl.Tag = p_Option
        l_Ctrl.DisabledBackColor = Color.Wheat
        l_Ctrl.BackColor = Me.CheckField
        l_Ctrl.ResizeType = ctlGet.MyResizeType.FontFromSize
        l_Ctrl.BorderStyle = BorderStyle.None
        l_Ctrl.TextAlign = HorizontalAlignment.Center
        l_Ctrl.Cursor = Cursors.Hand
        l_Ctrl.Font = New Font("Courier New", 10, FontStyle.Bold)
        l_Ctrl.MaxChars = CInt(Val(p_Option.Attributes("MaxChars").Value))
        p_Page.Controls.Add(l_Ctrl)

        ' txtSwitch_Click keeps the group's options exclusive and Txt_TextChanged updates flags,
        ' dependent fields and calculations.
        AddHandler l_Ctrl.TextChanged, AddressOf txtSwitch_Click
        AddHandler l_Ctrl.TextChanged, AddressOf Txt_TextChanged

    End Sub

    ''' <summary>
    ''' Creates the control or controls for one definition field, configured by its Type, and adds
    ''' them to the page.
    ''' </summary>
    Public Sub AddField(ByVal p_Page As System.Windows.Forms.TabPage, ByVal p_SubNodes As XmlElement)
        Dim l_Option As XmlNode
        Dim l_ctrlText As ctlGet
        Dim l_Type As String
        Dim l_Expr() As String

        l_Type = p_SubNodes.Attributes("Type").Value
        If l_Type = "Switch" Or l_Type = "InverseSwitch" Then
            For Each l_Option In p_SubNodes.SelectNodes("Option")
                ' A switch option with MaxChars 1 becomes a CheckBox, longer ones a
                ' TransparentCheck.
                AddSwitchField(p_Page, CType(l_Option, XmlElement), CType(IIf(Val(l_Option.Attributes("MaxChars").Value) = 1, MyControlType.CheckBox, MyControlType.TransparentCheck), MyControlType))
            Next

        Else
            l_ctrlText = New ctlGet
            With l_ctrlText
                .BackColor = Me.StandardField
                .DisabledBackColor = Color.Wheat
                .ResizeType = ctlGet.MyResizeType.FontFromSize
                .BorderStyle = BorderStyle.None
                .Font = New Font("Courier New", 10, FontStyle.Bold)
                .DropDownFont = New Font("Courier New", 9)
                .Name = "txt" & p_SubNodes.Attributes("Id").Value
                If p_SubNodes.Attributes("Alignment") IsNot Nothing Then
                    ' Center and Left map directly; any other Alignment value becomes Right.
                    .TextAlign = CType(IIf(p_SubNodes.Attributes("Alignment").Value = "Center", HorizontalAlignment.Center, IIf(p_SubNodes.Attributes("Alignment").Value = "Left", HorizontalAlignment.Left, HorizontalAlignment.Right)), HorizontalAlignment)
                End If
                ' The Tag keeps the definition element, which CalculateSizes, MouseHandler and
                ' itmZruseni_Click read back.
                .Tag = p_SubNodes
                .Text = ""

                Select Case l_Type
                    Case "Check"
                        .TextAlign = HorizontalAlignment.Center
                        .Cursor = Cursors.Hand
                        .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))

                        ' Druhy typ vysvetleni
                        If .MaxChars > 1 OrElse (p_SubNodes.Attributes("Inverse") IsNot Nothing AndAlso p_SubNodes.Attributes("Inverse").Value = "1") Then
                            .ControlType = ctlGet.MyControlType.TransparentCheck
                        Else
                            .ControlType = ctlGet.MyControlType.CheckBox
                        End If

                    Case "Copy"
                        If p_SubNodes.Attributes("Expresion") IsNot Nothing Then
                            ' Expresion has the form "<tab name>.<control name>", e.g.
                            ' "Strana1.txtFORM_5"; the source's TextChanged is hooked so edits
                            ' there recalculate and refresh the copy. The source must already
                            ' exist, else the lookup yields Nothing and throws.
                            l_Expr = (p_SubNodes.Attributes("Expresion").Value).Split(CChar("."))

                            AddHandler Me.TabControl.TabPages(l_Expr(0)).Controls(l_Expr(1)).TextChanged, AddressOf Txt_TextChanged
                        End If
                        .Enabled = False

                    Case "Date"
                        .ControlType = ctlGet.MyControlType.DateBox
                    Case "Invisible"
                        .Visible = False
                    Case "List"
                        Dim l_File As String = p_SubNodes.Attributes("Source").Value
                        Dim l_XD As XmlNode
                        .ControlType = ctlGet.MyControlType.DropDownBox
                        .DropDownKeyField = "Key"
                        .DropDownDisplayField = "DisplayValue"
                        .DropDownOtherField = ""

                        ' List entries come from the field's own children when Source is blank,
                        ' else from the Ciselnik element of a file in the forms folder (".XML"
                        ' added when the name has no extension), or of a string resource of that
                        ' name when no file exists.
                        If l_File.Trim = "" Then
                            l_XD = p_SubNodes
                        Else
                            Dim l_Dir As String = Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & l_File
                            Dim l_DS As XmlDocument = New XmlDocument
                            l_DS.XmlResolver = Nothing
                            If System.IO.File.Exists(l_Dir & IIf(System.IO.Path.HasExtension(l_Dir), "", ".XML")) Then
                                l_DS.Load(l_Dir & IIf(System.IO.Path.HasExtension(l_Dir), "", ".XML"))
                            Else
                                l_DS.LoadXml(g_Resources.GetString(l_File))
                            End If
                            l_XD = l_DS.SelectSingleNode("Ciselnik")
                        End If

                        For Each l_XD1 As XmlNode In l_XD
                            ' KeyField and DisplayField name which attributes of each entry hold
                            ' its key and its shown text.
                            .FillList(l_XD1.Attributes(p_SubNodes.Attributes("KeyField").Value).Value, l_XD1.Attributes(p_SubNodes.Attributes("DisplayField").Value).Value)
                        Next l_XD1
                    Case "ReadOnly"
                        ' ReadOnly fields become multi-line only when NumRows is above 1; they are
                        ' disabled either way.
                        If p_SubNodes.Attributes("NumRows") IsNot Nothing AndAlso Val(p_SubNodes.Attributes("NumRows").Value) > 1 Then
                            .ControlType = ctlGet.MyControlType.EditBox
                            .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))
                            .MaxRows = CInt(Val(p_SubNodes.Attributes("NumRows").Value))
                        Else
                            .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))
                            .MaxRows = 1
                        End If
                        .Enabled = False

                    Case "Text"
                        .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))

                    Case "EditBox"
                        .ControlType = ctlGet.MyControlType.EditBox
                        .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))
                        .MaxRows = CInt(Val(p_SubNodes.Attributes("NumRows").Value))

                    Case "Numeric"
                        .BackColor = Me.StandardField
                        .ControlType = ctlGet.MyControlType.NumericBox
                        .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))
                        .DecimalDigits = CInt(Val(p_SubNodes.Attributes("Precision").Value))

                    Case "Digits"
                        .BackColor = Me.StandardField
                        .ControlType = ctlGet.MyControlType.TextBoxDigits
                        .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))

                    ' Calculate fields are disabled numeric boxes whose text CalculateValues
                    ' writes.
                    Case "Calculate"
                        .ControlType = ctlGet.MyControlType.NumericBox
                        .MaxChars = CInt(Val(p_SubNodes.Attributes("MaxChars").Value))
                        .DecimalDigits = CInt(Val(p_SubNodes.Attributes("Precision").Value))
                        .Enabled = False

                End Select
                ' Every non-switch control reports changes through Txt_TextChanged.
                AddHandler l_ctrlText.TextChanged, AddressOf Txt_TextChanged
                p_Page.Controls.Add(l_ctrlText)
            End With
        End If
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
    End Sub
    ''' <summary>
    ''' Debounces layout: each picture resize restarts the timer, so ResizeForm runs once after
    ''' resizing stops.
    ''' </summary>
    Private Sub ImgResize(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        ' TimeStart setup
        ResizeTimer.Stop()
        ResizeTimer.Enabled = True
        ResizeTimer.Start()
    End Sub

    ''' <summary>
    ''' The first layout waits until the form is shown, when the tab sizes are real.
    ''' </summary>
    Private Sub FenraVik_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If g_FirstActivated Then
            Me.ResizeForm()
            g_FirstActivated = False
        End If
    End Sub
    ''' <summary>
    ''' For each page separately, registers every Numeric field as a variable "txt"+Id (unparsable
    ''' text counts as 0), then evaluates Calculate fields in document order, displaying each result
    ''' and registering it so later Calculate fields on the same page can use it; Copy fields take
    ''' the text of the named control.
    ''' </summary>
    Public Sub CalculateValues()
        Dim l_Evaluator As Evaluator
        Dim l_Nodes As XmlNode
        Dim l_SubNodes As XmlNode
        Dim l_record As Decimal
        Dim l_Expr As String
        Dim l_Array() As String

        ' Vypocet hodnot
        If Not Me.g_NoRecalculate Then
            For Each l_Nodes In _MainXML.SelectNodes("Formular/Pages")
                ' A fresh evaluator per page means expressions see only fields of their own page.
                l_Evaluator = New Evaluator

                For Each l_SubNodes In l_Nodes.SelectNodes("Field")
                    If l_SubNodes.Attributes("Type").Value = "Numeric" Then
                        If Not Decimal.TryParse(Panel1.Controls("TabControl").Controls("Strana" & l_Nodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value).Text, l_record) Then
                            l_record = 0
                        End If
                        l_Evaluator.AddVariables("txt" & l_SubNodes.Attributes("Id").Value, l_record)
                    End If
                Next

                For Each l_SubNodes In l_Nodes.SelectNodes("Field")
                    If l_SubNodes.Attributes("Type").Value = "Calculate" Then

                        l_Expr = l_SubNodes.Attributes("Expresion").Value
                        ' The result is shown with "N" formatting and the control's NumberFormat.
                        Panel1.Controls("TabControl").Controls("Strana" & l_Nodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value).Text = l_Evaluator.EvaluateExpression(l_Expr).ToString("N", CType(Panel1.Controls("TabControl").Controls("Strana" & l_Nodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value), ctlGet).NumberFormat)
                        l_Evaluator.AddVariables("txt" & l_SubNodes.Attributes("Id").Value, l_Evaluator.EvaluateExpression(l_Expr))
                    ElseIf l_SubNodes.Attributes("Type").Value = "Copy" AndAlso l_SubNodes.Attributes("Expresion") IsNot Nothing Then
                        l_Array = l_SubNodes.Attributes("Expresion").Value.Split(CChar("."))
                        ' A missing copy source is ignored and leaves the field unchanged.
                        Try
                            Panel1.Controls("TabControl").Controls("Strana" & l_Nodes.Attributes("Id").Value).Controls("txt" & l_SubNodes.Attributes("Id").Value).Text = Me.TabControl.TabPages(l_Array(0)).Controls(l_Array(1)).Text
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next l_Nodes
        End If
    End Sub
#End Region

#Region " Velikost a pozice "
    ''' <summary>
    ''' Positions and sizes one control from its definition element, scaling definition units by the
    ''' selected tab's client width over FormWidth; controls other than ctlGet, like the picture,
    ''' and Invisible fields are left alone.
    ''' </summary>
    Public Sub CalculateSizes(ByVal p_Object As Object)
        Dim l_Proportional As Double
        Dim l_Nodes As XmlNode = CType(p_Object.Tag, XmlNode)
        Dim l_Type As String
        Dim l_Ctrl As ctlGet

        ' Example: tab width 700 and FormWidth 2100 give 1/3, so Left 300 becomes 100 px.
        l_Proportional = Me.TabControl.TabPages(Me.TabControl.SelectedIndex).ClientSize.Width / Me.FormWidth

        If p_Object.GetType.Name = "ctlGet" Then
            l_Type = l_Nodes.Attributes("Type").Value
            If l_Type <> "Invisible" Then
                l_Ctrl = CType(p_Object, ctlGet)
                l_Ctrl.Location = New Point(Val(l_Nodes.Attributes("Left").Value) * l_Proportional, Val(l_Nodes.Attributes("Top").Value) * l_Proportional)
                ' Font size is 2.5 times the definition value times the scale: FontSize 10 at 1/3
                ' gives about 8.33.
                l_Ctrl.FontSize = CSng(2.5 * Val(l_Nodes.Attributes("FontSize").Value) * l_Proportional)
                If l_Nodes.Attributes("NumRows") Is Nothing Then
                    l_Ctrl.Size = New Size(Val(l_Nodes.Attributes("Width").Value) * l_Proportional, Val(l_Nodes.Attributes("Height").Value) * l_Proportional)
                Else
                    l_Ctrl.Size = New Size(Val(l_Nodes.Attributes("Width").Value) * l_Proportional, Val(l_Nodes.Attributes("Height").Value) * l_Proportional / Math.Max(1, Val(l_Nodes.Attributes("NumRows").Value)))
                    If Val(l_Nodes.Attributes("NumRows").Value) > 1 Then
                        l_Ctrl.Size = New Size(Val(l_Nodes.Attributes("Width").Value) * l_Proportional, Val(l_Nodes.Attributes("Height").Value) * l_Proportional)
                    End If
                End If

                ' A TransparentCheck copies the background area under it from the page picture,
                ' passed in definition units.
                If l_Ctrl.ControlType = ctlGet.MyControlType.TransparentCheck Then
                    If p_Object.Parent.Controls("imgPodklad") IsNot Nothing Then
                        l_Ctrl.CopyImage(CType(p_Object.Parent.Controls("imgPodklad"), PictureBox), CInt(Val(l_Nodes.Attributes("Left").Value)), CInt(Val(l_Nodes.Attributes("Top").Value)), CInt(Val(l_Nodes.Attributes("Width").Value)), CInt(Val(l_Nodes.Attributes("Height").Value)))
                    End If
                End If
            End If
        End If
    End Sub

    Private Function GetFont(ByVal p_Height As Integer) As Font
        Dim l_Return As Font = Nothing
        Dim l_Size As Single = 30
        Dim l_Loop As Boolean = True

        Do While l_Loop
            l_Return = New Font(Me.Font.FontFamily, l_Size, FontStyle.Bold)
            If g_Graphics.MeasureString("X", l_Return).Height > p_Height Then
                If l_Size = 1 Then
                    l_Loop = False
                Else
                    l_Size = l_Size - 1
                End If
            Else
                l_Loop = False
            End If
        Loop
        Return l_Return
    End Function
#End Region

#Region " txtSwitch "
    Private Sub txtSwitch_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_Dummy As String
        Dim l_Node As XmlNode


        l_Dummy = CType(sender.Tag, XmlNode).Attributes("Id").Value
        For Each l_Node In _MainXML.SelectSingleNode("/Formular/Pages/Field/Option[@Id='" & l_Dummy & "']").ParentNode.SelectNodes("Option")
            CType(sender.Parent.Controls("txt" & l_Node.Attributes("Id").Value), ctlGet).BorderStyle = BorderStyle.Fixed3D
        Next
    End Sub
    Private Sub txtSwitch_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_Dummy As String
        Dim l_Node As XmlNode

        l_Dummy = CType(sender.Tag, XmlNode).Attributes("Id").Value
        For Each l_Node In _MainXML.SelectSingleNode("/Formular/Pages/Field/Option[@Id='" & l_Dummy & "']").ParentNode.SelectNodes("Option")
            CType(sender.Parent.Controls("txt" & l_Node.Attributes("Id").Value), ctlGet).BorderStyle = BorderStyle.None
        Next
    End Sub
    ''' <summary>
    ''' Makes a switch group behave like radio buttons: turning one option on clears the others,
    ''' turning it off leaves all off.
    ''' </summary>
    Private Sub txtSwitch_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not (Me.g_SwitchAction Or g_NoRecalculate) Then
            Dim l_Dot As Boolean
            Dim l_Pid As String
            Dim l_Node As XmlNode

            Me.g_SwitchAction = True
            l_Pid = CType(sender.Tag, XmlNode).Attributes("Id").Value
            ' An inverse group uses " " as on and "X" as off, a normal group the reverse.
            Dim l_Inverze As Boolean = (CType(sender.Tag, XmlNode).Attributes("Inverse").Value = "1")

            ' l_Dot is True when the sender now shows the off character; empty text starts with
            ' neither, so it counts as turned on.
            l_Dot = (sender.text.ToUpper.StartsWith(IIf(l_Inverze, "X", " ")))


            ' The group is found as the parent of the sender's option on the current tab's page.
            For Each l_Node In Me._MainXML.SelectSingleNode("/Formular/Pages[@Id='" & Me.TabControl.SelectedTab.Name.Substring(6) & "']/Field/Option[@Id='" & l_Pid & "']").ParentNode.SelectNodes("Option")
                ' The appended space makes empty text count as off; this pass also clears the
                ' sender.
                If (sender.Parent.Controls("txt" & l_Node.Attributes("Id").Value).Text + " ").ToUpper.StartsWith(IIf(l_Inverze, " ", "X")) Then
                    sender.Parent.Controls("txt" & l_Node.Attributes("Id").Value).Text = IIf(l_Inverze, "X", " ")
                End If
            Next

            ' Example, normal group: typing "X" into B while A shows "X" clears both, then B is
            ' set back to "X" repeated MaxChars times.
            If Not l_Dot Then
                sender.Text = StrDup(CInt(sender.MaxChars), IIf(l_Inverze, " ", "X"))
            End If
            Me.g_Changed = (Me.g_RunMode = RunAction.Run)
            Me.g_SwitchAction = False
        End If
    End Sub
#End Region

#Region " txtDate "
    Private Sub txtDate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim l_txt As TextBox
        l_txt = CType(sender, TextBox)
        If l_txt.Text.Trim = "" Then
            Return
        End If

        Try
            Dim l_date As Date = CDate(l_txt.Text)
        Catch ex As Exception
            MessageBox.Show("Chybné datum (dd.mm.rrrr)", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End Try
    End Sub
#End Region

#Region " Obecne texty "
    ''' <summary>
    ''' Marks data as changed in Run mode, enables or disables fields whose WhenField names this
    ''' check control, then recalculates.
    ''' </summary>
    Private Sub Txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.g_Changed = (Me.g_RunMode = RunAction.Run)
        Dim l_Ctl As ctlGet
        Dim l_Nodes As XmlNodeList
        Dim l_Node As XmlElement
        Dim l_KontrCtl As ctlGet

        l_Ctl = CType(sender, ctlGet)

        If l_Ctl.ControlType = ctlGet.MyControlType.CheckBox Or l_Ctl.ControlType = ctlGet.MyControlType.TransparentCheck Then
            ' The control's name minus its "txt" prefix is the field Id that WhenField refers to.
            l_Nodes = _MainXML.SelectNodes("//Field[@WhenField='" + l_Ctl.Name.Substring(3) + "']")
            For Each l_Node In l_Nodes
                l_KontrCtl = CType(Controls.Find("txt" + l_Node.Attributes("Id").Value, True)(0), ctlGet)
                ' A CheckBox enables its dependants when it starts with "X", a TransparentCheck
                ' when it does not, matching what GeneratePDFFieldiText prints.
                If l_Ctl.ControlType = ctlGet.MyControlType.CheckBox Then
                    l_KontrCtl.Enabled = (l_Ctl.Text.ToUpper.StartsWith("X"))
                Else
                    l_KontrCtl.Enabled = Not (l_Ctl.Text.ToUpper.StartsWith("X"))
                End If
            Next
        End If

        Me.CalculateValues()
    End Sub
#End Region

#Region " Save Data "
    ''' <summary>
    ''' Copies every control's value into _MainData through SaveField, switch options one by one; in
    ''' file-based starts it then writes the data back, as XML to HomeDir or as the .pdu files named
    ''' in each page's FileName.
    ''' </summary>
    Private Sub SaveData()
        Dim l_Nodes As XmlNode
        Dim l_SubNodes As XmlNode


        ' Without data there is nothing to fill or write.
        If IsNothing(_MainData) Then Return

        Dim l_Type As String
        For Each l_Nodes In _MainXML.SelectNodes("Formular/Pages")
            For Each l_SubNodes In l_Nodes.SelectNodes("Field")
                l_Type = l_SubNodes.Attributes("Type").Value
                If l_Type = "Switch" Or l_Type = "InverseSwitch" Then
                    For Each l_OptionNodes As XmlNode In l_SubNodes.SelectNodes("Option")
                        SaveField(l_Nodes, l_OptionNodes)
                    Next
                Else
                    SaveField(l_Nodes, l_SubNodes)
                End If
            Next l_SubNodes
        Next l_Nodes

        ' Single-argument starts only update _MainData in memory, which itmXML_Click then exports.
        If Me.g_OldVersion Then
            If Me.g_OLDXml Then
                _MainData.Save(Me.HomeDir & "\" & Me.CmdLines(1))
            Else
                Dim l_data As XmlNode
                Dim l_nazev As String
                Dim l_Array() As String
                Dim l_SecId As XmlNode
                Dim l_Radek As Integer
                For Each l_data In _MainData.SelectNodes("Formular/Pages")
                    l_nazev = l_data.Attributes("FileName").Value
                    ' Each value goes to the line its field's SecId "Form_<line>" names, as
                    ' ConvertPdu reads it; a field without a SecId has no line.
                    l_Array = New String() {}
                    For l_j As Integer = 0 To l_data.ChildNodes.Count - 1
                        l_SecId = _MainXML.SelectSingleNode("/Formular/Pages[@Id='" & l_data.Attributes("Id").Value & "']//*[@Id='" & l_data.ChildNodes(l_j).Attributes("Id").Value & "']/@SecId")
                        If l_SecId Is Nothing Then Continue For
                        ' "Form_3" strips its five-character prefix to 3 and lands at index 2, the
                        ' third line; missing positions stay empty lines.
                        l_Radek = CInt(l_SecId.Value.Substring(5)) - 1
                        If l_Radek >= l_Array.Length Then ReDim Preserve l_Array(l_Radek)
                        ' CRLF inside a value becomes "|" again so each value stays on one line.
                        l_Array(l_Radek) = l_data.ChildNodes(l_j).InnerText.Trim.Replace(vbCrLf, "|")
                    Next

                    System.IO.File.WriteAllLines(l_nazev, l_Array, System.Text.Encoding.GetEncoding(1250))
                Next
            End If
        End If

        Me.g_Changed = False
    End Sub

    ''' <summary>
    ''' Stores one control's value into _MainData under its page and field Id, creating the Pages
    ''' and Field elements when missing, so after a save every definition field has a data element.
    ''' </summary>
    Private Sub SaveField(ByVal p_Nodes As XmlNode, ByVal p_SubNodes As XmlNode)
        Dim l_Work As String
        Dim l_PageData As XmlNode
        Dim l_Node As XmlNode

        ' A DropDownBox keeps its full text, a CheckBox keeps only its first character (a space
        ' when empty) and other controls drop trailing whitespace.
        If CType(Panel1.Controls("TabControl").Controls("Strana" & p_Nodes.Attributes("Id").Value).Controls("txt" & p_SubNodes.Attributes("Id").Value), ctlGet).ControlType = ctlGet.MyControlType.DropDownBox Then
            l_Work = Panel1.Controls("TabControl").Controls("Strana" & p_Nodes.Attributes("Id").Value).Controls("txt" & p_SubNodes.Attributes("Id").Value).Text
        ElseIf CType(Panel1.Controls("TabControl").Controls("Strana" & p_Nodes.Attributes("Id").Value).Controls("txt" & p_SubNodes.Attributes("Id").Value), ctlGet).ControlType = ctlGet.MyControlType.CheckBox Then
            l_Work = (Panel1.Controls("TabControl").Controls("Strana" & p_Nodes.Attributes("Id").Value).Controls("txt" & p_SubNodes.Attributes("Id").Value).Text + " ").Substring(0, 1)
        Else
            l_Work = Panel1.Controls("TabControl").Controls("Strana" & p_Nodes.Attributes("Id").Value).Controls("txt" & p_SubNodes.Attributes("Id").Value).Text.TrimEnd(New Char(-1) {})
        End If

        l_PageData = Me._MainData.SelectSingleNode("Formular/Pages[@Id='" & p_Nodes.Attributes("Id").Value & "']")

        l_Node = Nothing
        If Not IsNothing(l_PageData) Then
            l_Node = l_PageData.SelectSingleNode("Field[@Id='" & p_SubNodes.Attributes("Id").Value & "']")
        End If

        If IsNothing(l_Node) Then
            If IsNothing(l_PageData) Then
                l_PageData = _MainData.CreateElement("Pages")
                Dim l_Atribut1 As XmlAttribute = _MainData.CreateAttribute("Id")
                l_Atribut1.Value = p_Nodes.Attributes("Id").Value
                l_PageData.Attributes.Append(l_Atribut1)
                _MainData.SelectSingleNode("Formular").AppendChild(l_PageData)
            End If
            l_Node = _MainData.CreateElement("Field")
            Dim l_Atribut As XmlAttribute = _MainData.CreateAttribute("Id")
            l_Atribut.Value = p_SubNodes.Attributes("Id").Value
            l_Node.Attributes.Append(l_Atribut)
            l_PageData.AppendChild(l_Node)
            If l_Work <> "" Then
                l_Node.InnerText = l_Work
            End If
        Else
            ' An empty value replaces the existing element with a fresh one holding only the Id,
            ' so no old text remains.
            If l_Work <> "" Then
                l_Node.InnerText = l_Work
            Else
                Dim l_pom_node As XmlNode
                Dim l_Atribut As XmlAttribute
                l_pom_node = Me._MainData.CreateElement("Field")
                l_Atribut = _MainData.CreateAttribute("Id")
                l_Atribut.Value = p_SubNodes.Attributes("Id").Value
                l_pom_node.Attributes.Append(l_Atribut)
                l_PageData.ReplaceChild(l_pom_node, l_Node)
            End If
        End If


    End Sub

#End Region


#Region " Velikost setup "
    ''' <summary>
    ''' Sets the tab control's height so the selected page keeps the definition's aspect ratio, then
    ''' repositions every control on every page.
    ''' </summary>
    Private Sub ResizeForm()
        Dim l_pg_height As Integer

        If Me.g_Resize = True Then Return
        Me.g_Resize = True

        ' 297 is used when no definition is loaded.
        l_pg_height = 297
        If Not _MainXML Is Nothing Then
            l_pg_height = CInt(Val(_MainXML.SelectSingleNode("Formular").Attributes("PageHeight").Value))
        End If

        ' Example: page width 700, PageHeight 297 and FormWidth 2100 give 700*2970/2100 = 990,
        ' plus the tab strip overhead measured as the control's client height minus the page's.
        Me.TabControl.Height() = CType(((TabControl.TabPages(Me.TabControl.SelectedIndex).ClientSize.Width * l_pg_height * 10) / Me.FormWidth) + Me.TabControl.ClientSize.Height - TabControl.TabPages(Me.TabControl.SelectedIndex).ClientSize.Height, Integer)


        ' DoEvents lets the new height lay out before CalculateSizes reads the tab width; the
        ' g_Resize guard keeps this from re-entering.
        Application.DoEvents()

        For Each p_Page As TabPage In Me.TabControl.TabPages
            For Each p_Control As Object In p_Page.Controls
                Me.CalculateSizes(p_Control)
            Next
        Next

        Me.g_Resize = False
    End Sub

#End Region


#Region " Tiskové aktivity "
    ''' <summary>
    ''' Writes the PDF to a new temporary file and passes it to clsAdobe.Show.
    ''' </summary>
    Private Sub itmADOBE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmADOBE.Click
        Dim l_Adobe As clsAdobe
        Dim l_File As String

        l_File = System.IO.Path.GetTempFileName

        GeneratePDFiText(l_File)

        l_Adobe = New EkoSoftPDF.clsAdobe
        l_Adobe.Show(l_File, True)


    End Sub

    ''' <summary>
    ''' Prints through clsAdobe: a Nothing or empty Tag prints every page, a page Id only that page.
    ''' </summary>
    Private Sub itmTISK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim l_Adobe As clsAdobe
        Dim l_file As String

        ' The temporary name gets a ".pdf" extension before the PDF is written there.
        l_file = Path.ChangeExtension(System.IO.Path.GetTempFileName, "pdf")

        If sender.tag Is Nothing Then
            GeneratePDFiText(l_file)
        Else
            GeneratePDFiText(l_file, sender.tag)
        End If

        l_Adobe = New EkoSoftPDF.clsAdobe
        l_Adobe.Print(l_file, True, True)

    End Sub


    ''' <summary>
    ''' Menu items carry the page Id, so the tab name is "Strana" plus that Tag.
    ''' </summary>
    Private Sub itmStrana_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Načti zadanou stranu
        Me.TabControl.SelectedTab = Me.TabControl.TabPages("Strana" + sender.tag)
    End Sub

    Private Sub itmSAVE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmSAVE.Click
        With Me.SaveFile
            .DefaultExt = "PDF"
            .Filter = "AdobeReader dokument (*.pdf)|*.pdf"
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            ' The PDF is written only when the dialog is confirmed.
            If .ShowDialog(Me) = DialogResult.OK Then
                GeneratePDFiText(.FileName)
            End If
        End With
    End Sub

    Private Sub itmXML_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmXML.Click
        Dim l_Document As XmlDocument
        Dim l_Formular As IFenraVik

        If Me.g_Changed Then
            Call SaveData()
        End If

        ' Creates the first exported type of the form assembly with the edited and the original
        ' data; it must implement IFenraVik. Pending changes were copied into _MainData just
        ' before.
        l_Formular = CType(Me.g_Assembly.CreateInstance(Me.g_Assembly.GetExportedTypes()(0).FullName, True, Reflection.BindingFlags.CreateInstance, Nothing, New Object() {_MainData, g_Original}, Nothing, Nothing), IFenraVik)
        l_Document = l_Formular.CreateXML()

        ' The export is saved next to the application as "<RidiciXML>-out.XML".
        l_Document.Save(CESTY.AppPath & "\" & Me.RidiciXML & "-out.XML")

    End Sub

    Private Sub itmKONEC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles itmKONEC.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Toggles all backgrounds: when the item text starts with "B", pages with a blank image show
    ''' it and other pages show their full image; otherwise every page returns to its full image.
    ''' The text then flips between "S podkladem" and "Bez podkladu", which GeneratePDFiText reads
    ''' to match the screen.
    ''' </summary>
    Private Sub itmPodklad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles itmPodklad.Click
        For Each l_Nodes As XmlNode In _MainXML.SelectNodes("Formular/Pages")
            If CType(sender, ToolStripMenuItem).Text.StartsWith("B") AndAlso l_Nodes.Attributes("ImageBlank").Value.Trim <> "" Then

                Me.IsBlankImage = True
                If Me.g_OldVersion Then
                    ' File-based images load from the forms folder without the ".JPG" fallback
                    ' AddPage uses.
                    CType(Me.TabControl.TabPages("Strana" & l_Nodes.Attributes("Id").Value).Controls("imgPodklad"), PictureBox).Load(Application.CommonAppDataPath & "/../forms/" & Me.Folder & "/" & l_Nodes.Attributes("ImageBlank").Value)
                Else
                    CType(Me.TabControl.TabPages("Strana" & l_Nodes.Attributes("Id").Value).Controls("imgPodklad"), PictureBox).Image = CType(g_Resources.GetObject(l_Nodes.Attributes("ImageBlank").Value), Image)
                End If
            Else
                Me.IsBlankImage = False
                If Me.g_OldVersion Then
                    CType(Me.TabControl.TabPages("Strana" & l_Nodes.Attributes("Id").Value).Controls("imgPodklad"), PictureBox).Load(Application.CommonAppDataPath & "/../forms/" & Me.Folder & "/" & l_Nodes.Attributes("ImageFull").Value)
                Else
                    CType(Me.TabControl.TabPages("Strana" & l_Nodes.Attributes("Id").Value).Controls("imgPodklad"), PictureBox).Image = CType(g_Resources.GetObject(l_Nodes.Attributes("ImageFull").Value), Image)
                End If

            End If
        Next
        If CType(sender, ToolStripMenuItem).Text.StartsWith("B") Then
            CType(sender, ToolStripMenuItem).Text = "S podkladem"
        Else
            CType(sender, ToolStripMenuItem).Text = "Bez podkladu"
        End If

    End Sub

#End Region

#Region " Opravy formuláře "
    ''' <summary>
    ''' Toggles correction mode; Checked records the state so handlers are added and removed in
    ''' pairs across the whole form.
    ''' </summary>
    Private Sub itmOpravy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmOpravy.Click
        If sender.Checked Then
            sender.Checked = False
            sender.Text = "Přepnout do režimu opravy formuláře"
            Me.AddMouseHandler(Me, False)
        Else
            sender.Checked = True
            sender.Text = "Přepnout do režimu vyplňování"
            Me.AddMouseHandler(Me, True)
        End If
    End Sub
#End Region

#Region " Uloz formulář "

    ''' <summary>
    ''' Saves the definition to the same file FormClosing and GETPARAMS use.
    ''' </summary>
    Private Sub itmSaveSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmSaveSource.Click
        _MainXML.Save(Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & Me.Folder & ".xml")
    End Sub

#End Region

#Region " Odeslání na WWW"
    ''' <summary>
    ''' Packs the saved definition, existing List source files and every page image into
    ''' "&lt;Folder&gt;.ZIP" in the temp folder, uploads it to "Formulare" and deletes it.
    ''' </summary>
    Private Sub itmFTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmFTP.Click
        Dim l_ZipFile As ICSharpCode.SharpZipLib.Zip.ZipFile = Nothing


        ' An old archive is removed so the new one holds only this upload.
        If System.IO.File.Exists(System.IO.Path.GetTempPath & Me.Folder & ".ZIP") Then
            System.IO.File.Delete(System.IO.Path.GetTempPath & Me.Folder & ".ZIP")
        End If

        _MainXML.Save(Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & Me.Folder & ".xml")
        ' AddToArchive creates the archive and returns it by reference; the later additions depend
        ' on that.
        Me.AddToArchive(l_ZipFile, Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & Me.Folder & ".xml")
        Dim l_nodes As XmlElement
        Dim l_Soubor As String

        For Each l_nodes In _MainXML.SelectNodes("//Field[@Type='List']")
            l_Soubor = l_nodes.Attributes("Source").Value
            ' Only sources that name an existing file in the folder are packed; resource-based
            ' lists are not.
            If l_Soubor <> "" Then
                If System.IO.File.Exists(Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & l_Soubor) Then
                    l_ZipFile.BeginUpdate()
                    l_ZipFile.Add(Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & l_Soubor, l_Soubor)
                    l_ZipFile.CommitUpdate()
                End If
            End If
        Next

        For Each l_nodes In _MainXML.SelectNodes("Formular/Pages")
            If l_nodes.Attributes("ImageBlank").Value <> "" Then
                l_ZipFile.BeginUpdate()
                l_ZipFile.Add(Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & l_nodes.Attributes("ImageBlank").Value, l_nodes.Attributes("ImageBlank").Value)
                l_ZipFile.CommitUpdate()
            End If
            If l_nodes.Attributes("ImageFull").Value <> "" Then
                l_ZipFile.BeginUpdate()
                l_ZipFile.Add(Path.GetDirectoryName(Application.CommonAppDataPath) & "\forms\" & Me.Folder & "\" & l_nodes.Attributes("ImageFull").Value, l_nodes.Attributes("ImageFull").Value)
                l_ZipFile.CommitUpdate()
            End If
        Next
        l_ZipFile.Close()

        FTPUpload("Formulare", System.IO.Path.GetTempPath & Me.Folder & ".ZIP")

        System.IO.File.Delete(System.IO.Path.GetTempPath & Me.Folder & ".ZIP")

    End Sub

    ''' <summary>
    ''' Creates the archive and adds the file under its own name; on any exception it appends "_" to
    ''' the entry name and retries.
    ''' </summary>
    Private Sub AddToArchive(ByRef p_ZipFile As ICSharpCode.SharpZipLib.Zip.ZipFile, ByVal p_InputFile As String)
        Dim l_File As String

        l_File = Path.GetFileName(p_InputFile)

        Do
            Try
                p_ZipFile = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(System.IO.Path.GetTempPath & Me.Folder & ".ZIP")
                p_ZipFile.BeginUpdate()
                p_ZipFile.Add(p_InputFile, l_File)
                p_ZipFile.CommitUpdate()
            Catch ex As Exception
                l_File = l_File + "_"
                Continue Do
            End Try
            Exit Do
        Loop
    End Sub
#End Region

#Region " Inicializace ResizeTimer "

    ''' <summary>
    ''' The timer is a one-shot: it stops itself before laying out.
    ''' </summary>
    Private Sub ResizeTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResizeTimer.Tick
        ResizeTimer.Stop()
        ResizeTimer.Enabled = False
        Me.ResizeForm()
    End Sub
#End Region

#Region " Opravit/zruseni pole "
    ''' <summary>
    ''' Opens the field dialog for the control last clicked in correction mode.
    ''' </summary>
    Private Sub itmOprava_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmOprava.Click
        Dim l_result As DialogResult

        _EditForms = New frmChangeFieldParams()
        _EditForms.SetValues(g_Ctrl)
        l_result = _EditForms.ShowDialog(Me)
        _EditForms.Dispose()
        _EditForms = Nothing
        g_ChangeFormular = True
    End Sub

    ''' <summary>
    ''' After confirmation removes g_Ctrl's definition element and its control; the data in
    ''' _MainData is not touched.
    ''' </summary>
    Private Sub itmZruseni_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles itmZruseni.Click
        Dim l_result As DialogResult
        Dim l_XMLItem As XmlElement

        l_XMLItem = CType(g_Ctrl.Tag, XmlElement)

        l_result = MessageBox.Show("Opravdu zrušit pole s Id='" & l_XMLItem.Attributes("Id").Value & "'", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If l_result = DialogResult.Yes Then

            ' Jedna se se option, ale je to Switch/Invest. Switch (Vymazat vše, nejen jedno pole)
            If l_XMLItem.Name = "Option" AndAlso l_XMLItem.ParentNode.ChildNodes.Count = 1 Then
                l_XMLItem.ParentNode.ParentNode.RemoveChild(l_XMLItem.ParentNode)
            Else
                l_XMLItem.ParentNode.RemoveChild(CType(g_Ctrl.Tag, XmlNode))
            End If
            g_Ctrl.Parent.Controls.Remove(g_Ctrl)
            g_Ctrl = Nothing
            g_ChangeFormular = True
        End If

    End Sub
#End Region


End Class
