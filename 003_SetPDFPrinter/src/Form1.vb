' A form for choosing the PDF printer of one of three products, picked by the rgProduct radio
' group and a release year, and storing that choice for the current user. Load fills the year list
' and gathers printer names through WMI, falling back to PrinterSettings when WMI yields none.
' Checking printers refills the name combo box, from which one printer is chosen. The set button
' writes it to HKCU through SaveReg and writes every checked printer to an XML file under the
' roaming AppData folder. The product and year handlers rebuild the shared regpath and
' productrelease fields, which SaveReg, ReadReg and BuildPDFPrinterXML read, so these must run
' before any registry access.
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Security.Principal
Imports DevExpress.LookAndFeel
Imports DevExpress.Skins
Imports DevExpress.UserSkins
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Management
Imports DevExpress.XtraEditors.Controls

Public Class Form1
    ''' <summary>
    ''' Holds the selected year as text; it is refreshed from cbRelease whenever regpath is rebuilt
    ''' and later read by BuildPDFPrinterXML.
    ''' </summary>
    Dim productrelease As String = "2018"
    ''' <summary>
    ''' Key path relative to SOFTWARE, e.g. product\2018; SaveReg and ReadReg insert it between
    ''' SOFTWARE and their subpath, so it must be set before they are called.
    ''' </summary>
    Public regpath As String = Nothing

    Public Sub New()
        ' Runs before InitializeComponent so the bonus skins and form skinning are in place by the
        ' time the designer's controls are built.
        DevExpress.UserSkins.BonusSkins.Register()
        DevExpress.Skins.SkinManager.EnableFormSkins()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Years 2014 through 2019 are added as Integers, and the next line selects the last of
        ' them, 2019.
        For YEAR As Integer = 2014 To 2019
            cbRelease.Properties.Items.Add(YEAR)
        Next
        cbRelease.SelectedIndex = cbRelease.Properties.Items.Count - 1

        lbBuild.Text = "Build: " & My.Application.Info.Version.ToString

        ' Shows the stored printer using whatever regpath holds at this point of loading.
        lbPDFPrinterCurrent.Text = ReadReg(True, "Settings\PDF Export", "Printer")

        cbPDFPrintername.Properties.Items.Clear()
        cklbPDFPrinters.Items.Clear()
        Try
            ' Each ManagementObject is disposed right after its Name is read; any exception is
            ' swallowed, so the list may end up partial or empty.
            Using searcher As New ManagementObjectSearcher("SELECT * from Win32_Printer"), printers As ManagementObjectCollection = searcher.Get
                For Each objPrinter In printers
                    cklbPDFPrinters.Items.Add(objPrinter.GetPropertyValue("Name"))
                    objPrinter.Dispose()
                Next
            End Using
        Catch ex As Exception

        End Try

        ' The fallback runs only when WMI added no printer at all.
        If cklbPDFPrinters.Items.Count = 0 Then
            Try
                For Each printer As String In PrinterSettings.InstalledPrinters
                    cklbPDFPrinters.Items.Add(printer)
                Next printer
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub sbSetPDFPrinter_Click(sender As Object, e As EventArgs) Handles sbSetPDFPrinter.Click
        ' Product indexes 0, 1 and 2 each map to a key path; any other value leaves regpath as it
        ' was.
        productrelease = cbRelease.EditValue.ToString
        Select Case CInt(rgProduct.EditValue)
            Case 0
                regpath = "PELLAREL Tools\Drawing Manager\" & productrelease
            Case 1
                regpath = "PELLAREL Tools\Xporter\" & productrelease
            Case 2
                regpath = "PELLAREL Tools\Xporter Pro\" & productrelease
        End Select

        ' Convert.ToString turns a Nothing EditValue into an empty string, so an empty value is
        ' stored when no printer is chosen; the read back below shows what actually landed in the
        ' registry.
        SaveReg(True, "Settings\PDF Export", "Printer", Convert.ToString(cbPDFPrintername.EditValue))
        lbPDFPrinterCurrent.Text = ReadReg(True, "Settings\PDF Export", "Printer")
        ' Runs after productrelease was refreshed above, so the XML folder matches the year just
        ' saved.
        BuildPDFPrinterXML()
    End Sub

    Private Sub BuildPDFPrinterXML()
        Dim xmlFileName As String = "validpdfprinters.xml"
        Dim app As String = ""

        Select Case CInt(rgProduct.EditValue)
            Case 0
                ' Folder names join product and year with a space, unlike the registry path. For
                ' example, Xporter 2018 gives %APPDATA%\PELLAREL Tools\Xporter
                ' 2018\R1.0\enu\validpdfprinters.xml.
                app = "\PELLAREL Tools\Drawing Manager " & productrelease & "\R1.0\enu"
            Case 1
                app = "\PELLAREL Tools\Xporter " & productrelease & "\R1.0\enu"
            Case 2
                app = "\PELLAREL Tools\Xporter Pro " & productrelease & "\R1.0\enu"
        End Select
        ' The folder sits under the roaming ApplicationData folder of the current user.
        Dim FolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & app
        ' CreateDirectory builds every missing level of the path in one call.
        If Not Directory.Exists(FolderPath) Then Directory.CreateDirectory(FolderPath)
        ' Ensures a trailing backslash so the file name can be appended directly.
        If Not FolderPath.EndsWith("\") Then FolderPath += "\"

        ' With nothing checked no file is written, and any file already there is left untouched.
        If Me.cklbPDFPrinters.CheckedItems.Count > 0 Then
            ' The writer creates or overwrites the file, producing e.g. <PDFPrinters><Name>Printer
            ' A</Name></PDFPrinters>.
            Dim colPrinters As XmlTextWriter = New XmlTextWriter(FolderPath & xmlFileName, Encoding.UTF8)
            ' Passing True writes standalone="yes" in the XML declaration.
            colPrinters.WriteStartDocument(True)
            colPrinters.Formatting = Formatting.Indented
            colPrinters.Indentation = 2

            colPrinters.WriteStartElement("PDFPrinters")
            For Each itm As DevExpress.XtraEditors.Controls.CheckedListBoxItem In Me.cklbPDFPrinters.CheckedItems
                colPrinters.WriteStartElement("Name")
                colPrinters.WriteString(CStr(itm.Value))
                colPrinters.WriteEndElement()
            Next
            colPrinters.WriteEndElement()

            colPrinters.WriteEndDocument()
            colPrinters.Close()
        End If
    End Sub

    Private Sub sbuttonCancel_Click(sender As Object, e As EventArgs) Handles sbuttonCancel.Click
        Close()
    End Sub

    Private Sub xfrmSetPDFPrinter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Keys.Escape equals 27, the character code of the Escape key.
        If AscW(e.KeyChar) = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' With HKCU True the key is SOFTWARE\regpath\subpath under the current user. Otherwise
    ''' administrators write under HKLM and other users write to the VirtualStore copy in HKCU,
    ''' where Windows redirects HKLM writes from non-elevated processes. In each branch a missing
    ''' key is created before the value is set.
    ''' </summary>
    Public Sub SaveReg(ByVal HKCU As Boolean, ByVal subpath As String, ByVal keystr As String, ByVal regvalue As String)
        Dim rootKey As RegistryKey
        Dim keySub As RegistryKey
        Dim isadmin As Boolean
        If HKCU = True Then
            keySub = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, True)
            If keySub Is Nothing Then
                rootKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                ' CreateSubKey creates every missing level in one call, e.g. PELLAREL
                ' Tools\Xporter\2018\Settings\PDF Export.
                keySub = rootKey.CreateSubKey(regpath & "\" & subpath)
                rootKey.Close()
            End If
        Else
            Dim currentIdentity As WindowsIdentity = WindowsIdentity.GetCurrent
            Dim currentPrincipal As WindowsPrincipal = New WindowsPrincipal(currentIdentity)
            isadmin = currentPrincipal.IsInRole(WindowsBuiltInRole.Administrator)
            If isadmin = False Then
                keySub = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\" & regpath & "\" & subpath, True)
                If keySub Is Nothing Then
                    rootKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\", True)
                    keySub = rootKey.CreateSubKey(regpath & "\" & subpath)
                    rootKey.Close()
                End If
            Else
                keySub = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, True)
                If keySub Is Nothing Then
                    rootKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
                    keySub = rootKey.CreateSubKey(regpath & "\" & subpath)
                    rootKey.Close()
                End If
            End If
        End If
        ' The value is always stored as a string.
        keySub.SetValue(keystr, regvalue)
        keySub.Close()
    End Sub

    ''' <summary>
    ''' Chooses the key exactly as SaveReg does but opens it read-only and never creates it; a
    ''' missing key or missing value yields Defvalue.
    ''' </summary>
    Public Function ReadReg(ByVal HKCU As Boolean, ByVal subpath As String, ByVal keystr As String, Optional ByVal Defvalue As String = "") As String
        Dim keySub As RegistryKey
        Dim retvalue As Object
        If HKCU = True Then
            keySub = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, False)
        Else
            Dim currentIdentity As WindowsIdentity = WindowsIdentity.GetCurrent
            Dim currentPrincipal As WindowsPrincipal = New WindowsPrincipal(currentIdentity)
            Dim isadmin As Boolean = currentPrincipal.IsInRole(WindowsBuiltInRole.Administrator)
            If isadmin = False Then
                keySub = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\" & regpath & "\" & subpath, False)
            Else
                keySub = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, False)
            End If
        End If

        ' Returns before Close because no key was opened.
        If keySub Is Nothing Then
            Return Defvalue
        Else
            If keySub.GetValue(keystr) Is Nothing = False Then
                retvalue = keySub.GetValue(keystr)
            Else
                retvalue = Defvalue
            End If
        End If
        keySub.Close()
        Return CType(retvalue, String)
    End Function

    ''' <summary>
    ''' Rebuilds regpath for the newly chosen product and refreshes the label, so it shows that
    ''' product's stored printer.
    ''' </summary>
    Private Sub RadioGroup1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rgProduct.SelectedIndexChanged
        productrelease = cbRelease.EditValue.ToString
        Select Case CInt(rgProduct.EditValue)
            Case 0
                regpath = "PELLAREL Tools\Drawing Manager\" & productrelease
            Case 1
                regpath = "PELLAREL Tools\Xporter\" & productrelease
            Case 2
                regpath = "PELLAREL Tools\Xporter Pro\" & productrelease
        End Select

        lbPDFPrinterCurrent.Text = ReadReg(True, "Settings\PDF Export", "Printer")
    End Sub

    ''' <summary>
    ''' Same rebuild as the product handler, triggered when the year changes.
    ''' </summary>
    Private Sub cbRelease_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbRelease.SelectedIndexChanged
        productrelease = cbRelease.EditValue.ToString
        Select Case CInt(rgProduct.EditValue)
            Case 0
                regpath = "PELLAREL Tools\Drawing Manager\" & productrelease
            Case 1
                regpath = "PELLAREL Tools\Xporter\" & productrelease
            Case 2
                regpath = "PELLAREL Tools\Xporter Pro\" & productrelease
        End Select

        lbPDFPrinterCurrent.Text = ReadReg(True, "Settings\PDF Export", "Printer")
    End Sub

    ''' <summary>
    ''' Keeps cbPDFPrintername limited to the checked printers. The current choice is kept if it is
    ''' still among them; otherwise the first checked printer is chosen. For example, with A and B
    ''' checked and B chosen, unchecking B leaves [A] and selects A.
    ''' </summary>
    Private Sub cklbPDFPrinters_ItemCheck(sender As Object, e As DevExpress.XtraEditors.Controls.ItemCheckEventArgs) Handles cklbPDFPrinters.ItemCheck
        ' When nothing is checked the list is emptied and EditValue becomes an empty string, which
        ' the set button would then store.
        If Me.cklbPDFPrinters.CheckedItems.Count = 0 Then
            Me.cbPDFPrintername.Properties.Items.Clear()
            Me.cbPDFPrintername.EditValue = ""
        Else
            'Add checked printer(s) to cbPDFPrintername
            Me.cbPDFPrintername.Properties.Items.Clear()
            For Each itm As DevExpress.XtraEditors.Controls.CheckedListBoxItem In Me.cklbPDFPrinters.CheckedItems
                Me.cbPDFPrintername.Properties.Items.Add(itm.Value)
            Next
            'check if current PDFprinter is valid
            Dim validepdfprinter As Boolean = False
            ' A Nothing EditValue skips the search and falls through to choosing the first item.
            If Me.cbPDFPrintername.EditValue IsNot Nothing Then
                For Each printer As String In cbPDFPrintername.Properties.Items
                    If (Me.cbPDFPrintername.EditValue.ToString = printer) Then
                        validepdfprinter = True
                        Exit For
                    End If
                Next
            End If
            If (validepdfprinter = False) Then
                Me.cbPDFPrintername.EditValue = Nothing
                If (Me.cbPDFPrintername.Properties.Items.Count > 0) Then
                    Me.cbPDFPrintername.EditValue = Me.cbPDFPrintername.Properties.Items(0)
                End If
            End If
        End If
    End Sub
End Class
