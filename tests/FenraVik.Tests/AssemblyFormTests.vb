''' <summary>
''' Tests a data file whose form is served by a form assembly, here the sample VZOR. They cover how
''' it opens, its PDF output and its XML export. OpenVzor prepares the samples, creates the marker
''' file VZOR_OUT.XML in the program's temp folder so that Soubor -&gt; XML is enabled, and deletes
''' any earlier export. The tests then read g_Out, which holds only the export written by the test
''' itself. The export tests check that CreateXML sees the edited data, both while the form is open
''' and after it was closed with a save.
''' </summary>
Public Class AssemblyFormTests
    Private ReadOnly g_Out As String = Path.Combine(Samples.Base, "VZOR.xml-out.XML")

    ''' <summary>Opens the sample data file, with the output marker that enables Soubor -> XML.</summary>
    Private Function OpenVzor() As frmFenraVik
        Samples.Prepare()
        ' Where the program looks for it: its own temp folder, CESTY.Temp.
        Directory.CreateDirectory(CESTY.Temp & "VZOR.xml")
        File.WriteAllText(CESTY.Temp & "VZOR.xml\VZOR_OUT.XML", "")
        If File.Exists(g_Out) Then File.Delete(g_Out)
        Return OpenForm("VZOR.xml")
    End Function

    <Fact>
    Public Sub ADataFileOpensWithTheLayoutAndPicturesOfItsFormAssembly()
        Using l_Ui As New Ui, l_Form = OpenVzor()
            Assert.Equal("Vzorový formulář", l_Form.Text)
            Assert.Equal(2, l_Form.TabControl.TabPages.Count)
            Assert.NotNull(CType(l_Form.TabControl.TabPages("Strana2").Controls("imgPodklad"), PictureBox).Image)
            Assert.Equal("Eva Malá", Field(l_Form, "1", "NAME").Text)
            Assert.Equal("200.00", Field(l_Form, "1", "SUM").Text)
            Assert.Equal("Brno", Field(l_Form, "1", "MESTO").Value)
            Assert.True(l_Form.itmXML.Enabled)
            Dim l_File As String = Path.GetTempFileName()
            l_Form.GeneratePDFiText(l_File)
            ' The extracted text is split at form feeds, so index 1 is the second page, and the
            ' name must be printed there.
            Assert.Contains("Eva Malá", Pdf.Text(l_File).Split(vbFormFeed)(1))
        End Using
    End Sub

    <Fact>
    Public Sub XmlExportSavesTheDocumentTheAssemblyComputesFromTheEditedData()
        Using l_Ui As New Ui, l_Form = OpenVzor()
            Field(l_Form, "1", "A").Text = "10.00"
            l_Form.itmXML.PerformClick()
            Dim l_Export As New XmlDocument
            l_Export.Load(g_Out)
            Assert.Equal("10.00", l_Export.SelectSingleNode("Export/Field[@Id='A']").InnerText)
            ' A was edited, so its value differs from the original data and is marked Changed,
            ' while NAME, left as loaded, carries no mark.
            Assert.Equal("1", l_Export.SelectSingleNode("Export/Field[@Id='A']/@Changed").Value)
            Assert.Equal("59.75", l_Export.SelectSingleNode("Export/Field[@Id='SUM']").InnerText)
            Assert.Null(l_Export.SelectSingleNode("Export/Field[@Id='NAME']/@Changed"))
        End Using
    End Sub

    <Fact>
    Public Sub DataSavedOnCloseReachTheNextExport()
        Using l_Ui As New Ui
            Dim l_Form = OpenVzor()
            Field(l_Form, "1", "NAME").Text = "Eva Nová"
            ' The answer is queued before Close so that the "Uložit data ?" question is answered
            ' Yes.
            l_Ui.Answer(DialogResult.Yes)
            l_Form.Close()
            Ui.PumpUntil(Function() l_Form.IsDisposed)
            Assert.Equal({"Uložit data ?"}, l_Ui.Messages)
            ' The data stay in memory for the export: the data file is not rewritten.
            Assert.Contains("Eva Malá", File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("EkoSoftDir"), "VZOR.xml")))
            Dim l_Data As XmlDocument = CType(Ui.Field(l_Form, "_MainData"), XmlDocument)
            Assert.Equal("Eva Nová", l_Data.SelectSingleNode("Formular/Pages[@Id='1']/Field[@Id='NAME']").InnerText)
            ' The handler is called through reflection on the closed form, so the export must be
            ' built from the data kept at the save.
            Ui.Invoke(l_Form, "itmXML_Click", l_Form.itmXML, EventArgs.Empty)
            Dim l_Export As New XmlDocument
            l_Export.Load(g_Out)
            Assert.Equal("Eva Nová", l_Export.SelectSingleNode("Export/Field[@Id='NAME']").InnerText)
        End Using
    End Sub
End Class
