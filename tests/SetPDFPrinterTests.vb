Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports DevExpress.XtraEditors
Imports SetPDFPrinter

Public Class SetPDFPrinterTests
    Implements IDisposable
    Private ReadOnly form As New Form1()

    Public Sub New()
        For Each product As String In {"Drawing Manager\2019", "Xporter\2018", "Xporter Pro\2016"}
            Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\PELLAREL Tools\" & product, False)
        Next
        Dim folder As String = XmlFolder("Xporter 2018")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Shared Function XmlFolder(productRelease As String) As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PELLAREL Tools", productRelease, "R1.0", "enu")
    End Function

    Private Shared Sub StorePrinter(product As String, printer As String)
        Registry.CurrentUser.CreateSubKey("SOFTWARE\PELLAREL Tools\" & product & "\Settings\PDF Export").SetValue("Printer", printer)
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Sub Open()
        form.Show()
        Application.DoEvents()
    End Sub

    Private Sub Pick(product As String, release As Integer)
        Find(Of RadioGroup)("rgProduct").Controls.Cast(Of RadioButton)().Single(Function(button) button.Text = product).PerformClick()
        Dim releases As ComboBoxEdit = Find(Of ComboBoxEdit)("cbRelease")
        releases.SelectedIndex = releases.Items.IndexOf(release)
    End Sub

    Private Sub Tick(printer As String, ticked As Boolean)
        Dim printers As CheckedListBoxControl = Find(Of CheckedListBoxControl)("cklbPDFPrinters")
        printers.SetItemChecked(printers.Items.IndexOf(printer), ticked)
    End Sub

    Private ReadOnly Property DefaultPrinter As ComboBoxEdit
        Get
            Return Find(Of ComboBoxEdit)("cbPDFPrintername")
        End Get
    End Property

    <Fact>
    Public Sub OpenShowsReleasesBuildStoredPrinterAndTheMachinesPrinters()
        StorePrinter("Drawing Manager\2019", "Draft")
        Open()
        Dim releases As ComboBoxEdit = Find(Of ComboBoxEdit)("cbRelease")
        Assert.Equal({2014, 2015, 2016, 2017, 2018, 2019}, releases.Items.Cast(Of Integer)())
        Assert.Equal(2019, releases.EditValue)
        Assert.Equal("Build: " & GetType(Form1).Assembly.GetName().Version.ToString(), Find(Of Label)("lbBuild").Text)
        Assert.Equal("Draft", Find(Of Label)("lbPDFPrinterCurrent").Text)
        Dim installed As String() = PrinterSettings.InstalledPrinters.Cast(Of String)().OrderBy(Function(name) name, StringComparer.Ordinal).ToArray()
        Assert.Contains("Adobe PDF", installed)
        Assert.Equal(installed, Find(Of CheckedListBoxControl)("cklbPDFPrinters").Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub SwitchingProductOrReleaseReadsItsPrinter()
        StorePrinter("Xporter Pro\2016", "PDF")
        Open()
        Pick("PELLAREL Xporter Pro", 2019)
        Assert.Equal("", Find(Of Label)("lbPDFPrinterCurrent").Text)
        Pick("PELLAREL Xporter Pro", 2016)
        Assert.Equal("PDF", Find(Of Label)("lbPDFPrinterCurrent").Text)
    End Sub

    <Fact>
    Public Sub TickedPrintersAreOfferedAndTheDefaultKeptWhileTicked()
        Open()
        Tick("PDF", True)
        Tick("Adobe PDF", True)
        Assert.Equal({"Adobe PDF", "PDF"}, DefaultPrinter.Properties.Items.Cast(Of String)())
        Assert.Equal("PDF", DefaultPrinter.EditValue)

        Tick("Draft", True)
        Assert.Equal("PDF", DefaultPrinter.EditValue)
        Tick("PDF", False)
        Assert.Equal("Adobe PDF", DefaultPrinter.EditValue)
        Tick("Adobe PDF", False)
        Tick("Draft", False)
        Assert.Equal(0, DefaultPrinter.Properties.Items.Count)
        Assert.Equal("", DefaultPrinter.EditValue)
    End Sub

    <Fact>
    Public Sub SetStoresTheDefaultAndWritesTheTickedPrinters()
        Open()
        Pick("PELLAREL Xporter", 2018)
        Tick("Adobe PDF", True)
        Tick("PDF", True)
        DefaultPrinter.SelectedIndex = DefaultPrinter.Items.IndexOf("PDF")
        Find(Of SimpleButton)("sbSetPDFPrinter").PerformClick()

        Assert.Equal("PDF", Registry.CurrentUser.OpenSubKey("SOFTWARE\PELLAREL Tools\Xporter\2018\Settings\PDF Export").GetValue("Printer"))
        Assert.Equal("PDF", Find(Of Label)("lbPDFPrinterCurrent").Text)
        Dim names = XDocument.Load(Path.Combine(XmlFolder("Xporter 2018"), "validpdfprinters.xml")).Root.Elements("Name").Select(Function(name) name.Value)
        Assert.Equal({"Adobe PDF", "PDF"}, names)
    End Sub

    <Fact>
    Public Sub SetWithNoneTickedStoresAnEmptyPrinterAndWritesNoFile()
        StorePrinter("Xporter\2018", "PDF")
        Open()
        Pick("PELLAREL Xporter", 2018)
        ' Set right after opening, before any printer was ticked.
        Find(Of SimpleButton)("sbSetPDFPrinter").PerformClick()
        Assert.Equal("", Registry.CurrentUser.OpenSubKey("SOFTWARE\PELLAREL Tools\Xporter\2018\Settings\PDF Export").GetValue("Printer"))

        StorePrinter("Xporter\2018", "PDF")
        Tick("PDF", True)
        Tick("PDF", False)
        Find(Of SimpleButton)("sbSetPDFPrinter").PerformClick()

        Assert.Equal("", Registry.CurrentUser.OpenSubKey("SOFTWARE\PELLAREL Tools\Xporter\2018\Settings\PDF Export").GetValue("Printer"))
        Assert.False(File.Exists(Path.Combine(XmlFolder("Xporter 2018"), "validpdfprinters.xml")))
    End Sub

    <Fact>
    Public Sub CloseButtonAndEscapeCloseTheWindow()
        Open()
        Find(Of SimpleButton)("sbuttonCancel").PerformClick()
        Assert.False(form.Visible)

        ' Escape typed while a child control has the focus: its window gets the character.
        Using second As New Form1()
            second.Show()
            Dim release As Control = second.Controls.Find("cbRelease", True).Single()
            Dim escape As Message = Message.Create(release.Handle, &H102, New IntPtr(27), IntPtr.Zero)
            GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(release, {escape})
            Assert.False(second.Visible)
        End Using
    End Sub
End Class
