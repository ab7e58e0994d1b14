Imports System.Reflection
Imports System.Xml
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Ionic.Zip
Imports PELLAREL

Public Class XporterInitTests
    Implements IDisposable
    Private Const KeyPath As String = "SOFTWARE\PELLAREL Tools\Xporter\2019\"
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "PELLAREL Tests " & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
        Registry.CurrentUser.DeleteSubKeyTree(KeyPath & "Tests", False)
        Registry.LocalMachine.DeleteSubKeyTree(KeyPath & "Tests", False)
        Registry.CurrentUser.DeleteSubKeyTree(KeyPath & "Settings", False)
    End Sub

    Private Shared Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Dim method As MethodInfo = GetType(PELLARELXporterInit).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance)
        Return method.Invoke(target, args)
    End Function

    <Fact>
    Public Sub ManifestLoadsTheAddInThatCarriesTheButtonImages()
        Dim manifest As New XmlDocument()
        manifest.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PELLAREL.addin"))
        Dim addIn As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, manifest.SelectSingleNode("//Assembly").InnerText))
        Dim application As Object = Activator.CreateInstance(addIn.GetType(manifest.SelectSingleNode("//FullClassName").InnerText, True))
        Assert.IsAssignableFrom(Of IExternalApplication)(application)
        Dim images As String() = {"PELLAREL_Xporter_Ribbon_32x32_96.png", "PELLAREL_Xporter_Ribbon_16x16_96.png", "PELLAREL_Xporter_PRO_Star_16x16_96.png", "PELLAREL_Xporter_PRO_Sheet_16x16_96.png", "PELLAREL_XP_View_16x16_96.png"}
        Assert.Subset(New HashSet(Of String)(addIn.GetManifestResourceNames()), New HashSet(Of String)(images))
        ' The same images as bitmaps, through the add-in's own My.Resources.
        Dim resources As Type = addIn.GetType("PELLAREL.My.Resources.Resources", True)
        For Each image As String In images
            Dim bitmap As Object = resources.GetProperty(Path.GetFileNameWithoutExtension(image), BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
            Assert.IsType(Of System.Drawing.Bitmap)(bitmap)
        Next
    End Sub

    <Fact>
    Public Sub UpdateUnpacksIntoTheFolderAndOverwritesExistingFiles()
        File.WriteAllText(Path.Combine(folder, "PELLAREL_Xporter.dll"), "old")
        Dim update As String = Path.Combine(folder, "update.zip")
        Using zip As New ZipFile()
            zip.AddEntry("PELLAREL_Xporter.dll", "new")
            zip.AddEntry("lang/enu.xml", "<enu />")
            zip.Save(update)
        End Using

        Assert.True(CBool(CallPrivate(Nothing, "unzipfile", folder, update)))
        Assert.Equal("new", File.ReadAllText(Path.Combine(folder, "PELLAREL_Xporter.dll")))
        Assert.Equal("<enu />", File.ReadAllText(Path.Combine(folder, "lang", "enu.xml")))
    End Sub

    <Theory>
    <InlineData("..\x.dll", False)>
    <InlineData("../Addins2/x.dll", False)>
    <InlineData("lang/enu.xml", True)>
    Public Sub UpdateEntriesMustLieInsideTheFolder(entry As String, inside As Boolean)
        Assert.Equal(inside, CBool(CallPrivate(Nothing, "IsInsideFolder", Path.Combine(folder, "Addins"), entry)))
    End Sub

    <Fact>
    Public Sub RegistryIsSavedAndReadPerUserAndForTheMachine()
        Assert.Equal("default", CallPrivate(Nothing, "ReadReg", True, "Tests", "Status", "default"))
        CallPrivate(Nothing, "SaveReg", True, "Tests", "Status", "True")
        Assert.Equal("default", CallPrivate(Nothing, "ReadReg", True, "Tests", "Missing", "default"))
        Assert.Equal("True", CallPrivate(Nothing, "ReadReg", True, "Tests", "Status", "default"))

        ' As root, the machine branch is taken.
        CallPrivate(Nothing, "SaveReg", False, "Tests", "Download File", "")
        Assert.Equal("", Registry.LocalMachine.OpenSubKey(KeyPath & "Tests").GetValue("Download File"))
        Assert.Equal("", CallPrivate(Nothing, "ReadReg", False, "Tests", "Download File", "default"))
    End Sub

    <Theory>
    <InlineData("True", "The <in-session> print settings differ from the view's print settings. The <in-session> print settings will be used.", True)>
    <InlineData("False", "The <in-session> print settings differ from the view's print settings. The <in-session> print settings will be used.", False)>
    <InlineData("True", "The file is read-only.", False)>
    Public Sub PrintSettingsDialogIsClosedOnlyDuringAnExport(exportStarted As String, message As String, closed As Boolean)
        CallPrivate(Nothing, "SaveReg", True, "Settings", "Xporter Export Started", exportStarted)
        Dim dialog As New TaskDialogShowingEventArgs(message)
        CallPrivate(New PELLARELXporterInit(), "AutoClose_AppDialogShowing", Nothing, dialog)
        Assert.Equal(closed, dialog.Result = TaskDialogResult.Close)
    End Sub

    <Fact>
    Public Sub ShutdownRemovesTheAutoCloseHandler()
        Dim addIn As New PELLARELXporterInit()
        Dim app As New UIControlledApplication()
        AddHandler app.DialogBoxShowing, CType([Delegate].CreateDelegate(GetType(EventHandler(Of DialogBoxShowingEventArgs)), addIn, "AutoClose_AppDialogShowing"), EventHandler(Of DialogBoxShowingEventArgs))
        Assert.Equal(Result.Succeeded, addIn.OnShutdown(app))
        Assert.Null(GetType(UIControlledApplication).GetField("DialogBoxShowingEvent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app))
    End Sub
End Class
