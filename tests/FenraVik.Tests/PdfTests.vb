''' <summary>
''' Checks the PDF the form produces when it is saved, printed, shown or written on closing, along
''' with field placement, colours, conditional text and page backgrounds. Printing and showing are
''' checked through the reader's log at g_Log. FillDemo deletes the old log and fills NAME, and
''' ReaderLog waits for the new log before reading it, so those tests must call FillDemo first.
''' Direct output goes through GeneratePDFiText into a temp file and is read back with the Pdf
''' helpers.
''' </summary>
Public Class PdfTests
    Private ReadOnly g_Log As String = Path.Combine(Samples.Base, "PdfReader.log")

    ''' <summary>The reader stand-in's log after the program has handed it a PDF.</summary>
    Private Function ReaderLog() As String
        ' The wait lasts until the log holds a form feed, not merely until the file appears, with
        ' 30 passed as the limit.
        Ui.PumpUntil(Function() File.Exists(g_Log) AndAlso File.ReadAllText(g_Log).Contains(vbFormFeed), 30)
        Return File.ReadAllText(g_Log)
    End Function

    Private Function FillDemo() As frmFenraVik
        Samples.Prepare()
        ' Deleting the log first keeps ReaderLog from returning a log left by an earlier test.
        If File.Exists(g_Log) Then File.Delete(g_Log)
        Dim l_Form = OpenForm("Formulář", "DEMO.xml")
        Field(l_Form, "1", "NAME").Text = "Petr Šťastný"
        Return l_Form
    End Function

    <Fact>
    Public Sub SaveWritesTheFilledFormAsPdf()
        Dim l_File As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
        Using l_Ui As New Ui, l_Form = FillDemo()
            l_Ui.ChooseFile(l_Form.SaveFile, l_File)
            l_Form.itmSAVE.PerformClick()
            Dim l_Text As String = Pdf.Text(l_File)
            ' The extracted text is split into pages by form feed: NAME is on page 1 and Podpis is
            ' on page 2.
            Assert.Contains("Petr Šťastný", l_Text.Split(vbFormFeed)(0))
            Assert.Contains("Podpis", l_Text.Split(vbFormFeed)(1))
        End Using
    End Sub

    <Fact>
    Public Sub PrintOnePageHandsOnlyThatPageToTheReader()
        Using l_Ui As New Ui, l_Form = FillDemo()
            CType(l_Form.itmTISK.DropDownItems("itmStrana1"), ToolStripMenuItem).PerformClick()
            Dim l_Log As String = ReaderLog()
            Assert.StartsWith("print /p /h ", l_Log)
            Assert.Contains("Petr Šťastný", l_Log)
            ' Only page 1 is handed over, so page 2's text is absent.
            Assert.DoesNotContain("Podpis", l_Log)
        End Using
    End Sub

    <Fact>
    Public Sub PrintAllPagesHandsEveryPageToTheReader()
        Using l_Ui As New Ui, l_Form = FillDemo()
            CType(l_Form.itmTISK.DropDownItems("itmStranaAll"), ToolStripMenuItem).PerformClick()
            Dim l_Log As String = ReaderLog()
            Assert.StartsWith("print /p /h ", l_Log)
            Assert.Contains("Petr Šťastný", l_Log)
            Assert.Contains("Podpis", l_Log)
        End Using
    End Sub

    <Fact>
    Public Sub ShowOpensThePdfInTheReader()
        Using l_Ui As New Ui, l_Form = FillDemo()
            l_Form.itmADOBE.PerformClick()
            Dim l_Log As String = ReaderLog()
            Assert.StartsWith("show /n ", l_Log)
            Assert.Contains("Petr Šťastný", l_Log)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowWritesFilePdfFirst()
        Using l_Ui As New Ui
            Dim l_Form = FillDemo()
            ' EkoSoftDir names the folder where file.pdf is written on closing.
            Dim l_Data As String = Environment.GetEnvironmentVariable("EkoSoftDir")
            l_Ui.Answer(DialogResult.No)
            l_Form.Close()
            Ui.PumpUntil(Function() l_Form.IsDisposed)
            ' The save question is the only one asked, and answering No still leaves file.pdf
            ' written.
            Assert.Equal({"Uložit data ?"}, l_Ui.Messages)
            Assert.Contains("Petr Šťastný", Pdf.Text(Path.Combine(l_Data, "file.pdf")))
        End Using
    End Sub

    <Fact>
    Public Sub FieldsPrintAlignedInTheirBoxes()
        Dim l_File As String = Path.GetTempFileName()
        Using l_Ui As New Ui, l_Form = FillDemo()
            l_Form.GeneratePDFiText(l_File)
            ' Layout units are tenths of a millimetre: 0.1 / 0.35294 points each.
            Dim l_Left = Pdf.Edges(l_File, "Petr")
            Dim l_Right = Pdf.Edges(l_File, "12345678")
            Dim l_Centre = Pdf.Edges(l_File, "15.12.2026")
            ' Layout 200 gives about 56.67 points for the left edge. 1801 gives about 510.3 for
            ' the right edge of a right-aligned field, and 450.5 gives about 127.6 for the middle
            ' of a centred one, each within a point or two.
            Assert.InRange(l_Left(0), 200 * 0.28334 - 1, 200 * 0.28334 + 1)
            Assert.InRange(l_Right(1), 1801 * 0.28334 - 2, 1801 * 0.28334 + 1)
            Assert.InRange((l_Centre(0) + l_Centre(1)) / 2, 450.5 * 0.28334 - 2, 450.5 * 0.28334 + 2)
        End Using
    End Sub

    <Fact>
    Public Sub FillModePrintsBlackAndEditModeBlueWithBoldFields()
        Dim l_File As String = Path.GetTempFileName()
        Using l_Ui As New Ui, l_Form = FillDemo()
            l_Form.GeneratePDFiText(l_File, "1")
            ' rg sets the fill colour in the page content, where 0 0 0 is black and 0 0 1 is blue.
            Assert.Contains("0 0 0 rg", Pdf.Content(l_File, 1))
            Assert.DoesNotContain("0 0 1 rg", Pdf.Content(l_File, 1))
            ' The font name Courier-Bold appears in the file bytes when bold fields are used.
            Assert.Contains("Courier-Bold", Global.System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(l_File)))
        End Using
        Using l_Ui As New Ui, l_Form = OpenForm("/Edit", "Formulář", "DEMO.xml")
            l_Form.GeneratePDFiText(l_File, "1")
            Assert.Contains("0 0 1 rg", Pdf.Content(l_File, 1))
        End Using
    End Sub

    <Fact>
    Public Sub UncheckedWhenFieldAndListsFollowTheScreen()
        Dim l_File As String = Path.GetTempFileName()
        Using l_Ui As New Ui, l_Form = FillDemo()
            l_Form.GeneratePDFiText(l_File, "1")
            Dim l_Text As String = Pdf.Text(l_File)
            Assert.Contains("Poznámka u zaškrtnutí", l_Text)
            Assert.Contains("Praha", l_Text)
            Assert.Contains("Beta", l_Text)
            ' A single space unchecks CHK, and the note tied to it must then disappear.
            Field(l_Form, "1", "CHK").Text = " "
            l_Form.GeneratePDFiText(l_File, "1")
            Assert.DoesNotContain("Poznámka", Pdf.Text(l_File))
        End Using
        ' Edit mode fills no list, so no entry is chosen.
        Using l_Ui As New Ui, l_Form = OpenForm("/Edit", "Formulář", "DEMO.xml")
            l_Form.GeneratePDFiText(l_File, "1")
            Dim l_Text As String = Pdf.Text(l_File)
            Assert.Contains("123456789a", l_Text)
            For Each l_Entry In {"Alfa", "Beta", "Praha", "Brno", "Ostrava"}
                Assert.DoesNotContain(l_Entry, l_Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub BackgroundFollowsTheScreenAndPagesWithoutBlankKeepTheirFullPicture()
        Dim l_File As String = Path.GetTempFileName()
        Dim l_Forms As String = Path.Combine(Samples.FormsDir(), "DEMO")
        Using l_Ui As New Ui, l_Form = FillDemo()
            ' With this setting, page 1 prints over its blank picture _DEMO1.jpg and page 2 over
            ' its full DEMO2.jpg.
            Assert.Equal("S podkladem", l_Form.itmPodklad.Text)
            l_Form.GeneratePDFiText(l_File)
            Assert.Equal(File.ReadAllBytes(Path.Combine(l_Forms, "_DEMO1.jpg")), Pdf.Picture(l_File, 1))
            Assert.Equal(File.ReadAllBytes(Path.Combine(l_Forms, "DEMO2.jpg")), Pdf.Picture(l_File, 2))
            ' After the toggle, page 1 uses its full picture DEMO1.jpg.
            l_Form.itmPodklad.PerformClick()
            l_Form.GeneratePDFiText(l_File)
            Assert.Equal(File.ReadAllBytes(Path.Combine(l_Forms, "DEMO1.jpg")), Pdf.Picture(l_File, 1))
        End Using
    End Sub
End Class
