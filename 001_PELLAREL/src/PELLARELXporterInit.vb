' Revit external application that, at startup, puts one main command button and a stack of three
' shortcut buttons on the ribbon and installs a pending update package. OnStartup finds or creates
' the custom tab and its two panels, falling back to the Add-Ins tab, and points each button at a
' command class in a sibling assembly. It then reads an update path from the registry and extracts
' that archive into the application folder. A DialogBoxShowing handler, added at startup and
' removed at shutdown, closes one print-settings task dialog while a registry flag marks an export
' as running. ReadReg and SaveReg choose their registry key the same way under regpath, and
' unzipfile checks every entry with IsInsideFolder before extracting any.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Reflection
Imports System.IO
Imports System.Windows.Media.Imaging
Imports System.Windows.Media
Imports Microsoft.Win32
Imports System.Security.Principal
Imports Ionic.Zip
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.Exceptions


<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
Public Class PELLARELXporterInit
    Implements Autodesk.Revit.UI.IExternalApplication
    Public Shared m_app As UIApplication
    ''' <summary>
    ''' Shared field initializers run in declaration order, so regpath is built from this value
    ''' once, when the type initializes; assigning productrelease later does not change regpath.
    ''' </summary>
    Public Shared productrelease As String = "2019"
    ''' <summary>
    ''' For example, "2019" gives the key path "SOFTWARE\PELLAREL
    ''' Tools\Xporter\2019\&lt;subpath&gt;".
    ''' </summary>
    Public Shared regpath As String = "PELLAREL Tools\Xporter\" & productrelease

	Public Function OnShutdown(application As UIControlledApplication) As Result Implements IExternalApplication.OnShutdown
		' Undoes the AddHandler in OnStartup so the handler does not stay attached after the
		' add-in shuts down.
		RemoveHandler application.DialogBoxShowing, AddressOf AutoClose_AppDialogShowing
		Return Result.Succeeded
	End Function
    Private Sub AutoClose_AppDialogShowing(sender As Object, args As DialogBoxShowingEventArgs)
        Dim tdargs As TaskDialogShowingEventArgs = TryCast(args, TaskDialogShowingEventArgs)
        If tdargs IsNot Nothing Then
            ' Reads the per-user flag. A missing key or value returns the default, which VB
            ' converts from False to the string "False", so the dialog is closed only while the
            ' stored value reads as True.
            If ReadReg(True, "Settings", "Xporter Export Started", False) = True Then
                If tdargs.Message.Contains("print settings. The <in-session> print settings will be used") Then
                    ' Only task dialogs whose message contains this exact text are closed; every
                    ' other dialog is left for the user.
                    args.OverrideResult(TaskDialogResult.Close)
                End If
            End If
        End If
    End Sub
    Public Function OnStartup(ByVal app As UIControlledApplication) As Result Implements IExternalApplication.OnStartup
		' Added before the Try, so the handler stays registered even when ribbon setup later fails
		' and the method returns Failed.
		AddHandler app.DialogBoxShowing, AddressOf AutoClose_AppDialogShowing

		Try
			' Localize all so can be changed
			Dim strAssemblyFile As String = "PELLAREL_Xporter.dll"
			Dim strAddInAssemblyFile As String = "BravaRix.dll"
			' Full type names, namespace included, that Revit loads from aName when the matching
			' button is pressed; they must match the command classes exactly.
			Dim strAssemblyXPclass As String = "PELLARELXporter.clStart" 'class
			Dim strAssemblyXPLongName As String = "PELLAREL Xporter"
			Dim strAssemblyXPShortName As String = "PELLAREL Xporter"
			Dim strTooltipMessage1 As String = "Start PELLAREL Xporter and define the parameters, sheets and views to import."
			Dim strImageName1 As String = "PELLAREL_Xporter_Ribbon_32x32_96.png" ' must be png as set in project debug file with an embedded resource link to the file
			Dim strImageName2 As String = "PELLAREL_Xporter_Ribbon_16x16_96.png" ' must be png as set in project debug file with an embedded resource link to the file

			Dim strAssemblyXPclassCurrent As String = "PELLARELXporter.clStartCurrent" 'class
			Dim strImageNameS1 As String = "PELLAREL_Xporter_PRO_Star_16x16_96.png" ' must be png as set in project debug file with an embedded resource link to the file
			Dim strImageNameS2 As String = "PELLAREL_Xporter_PRO_Star_16x16_96.png" ' must be png as set in project debug file with an embedded resource link to the file
			Dim strTooltipMessageS1 As String = "Start PELLAREL Xporter and import the current sheet or view only using the last imported parameter settings."

			Dim strAssemblyXPclassSheet As String = "PELLARELXporter.clStartSheets" 'class
			Dim strImageNameP1 As String = "PELLAREL_Xporter_PRO_Sheet_16x16_96.png" ' must be png as set in project debug file with an embedded resource link to the file
			Dim strImageNameP2 As String = "PELLAREL_Xporter_PRO_Sheet_16x16_96.png" ' must be png as set in project debug file with an embedded resource link to the file
            Dim strTooltipMessageP1 As String = "Start PELLAREL Xporter and importing all Revit sheets only using the last imported parameter settings."

            Dim strAssemblyXPclassView As String = "PELLARELXporter.clStartViews" 'class
            Dim strImageNameV1 As String = "PELLAREL_XP_View_16x16_96.png" ' must be png as set in project debug file with an embedded resource link to the file
            Dim strImageNameV2 As String = "PELLAREL_XP_View_16x16_96.png" ' must be png as set in project debug file with an embedded resource link to the file
            Dim strTooltipMessageV1 As String = "Start PELLAREL Xporter and importing all Revit views only using the last imported parameter settings."


			' This is where the localize starts


			Dim strPanelName1 As String = "PELLAREL Xporter"
			Dim strPanelName2 As String = "PELLAREL Xporter Export Shortcuts"
			Dim strPanelTitle2 As String = "Export Shortcuts"

			Dim strAssemblyLocation As String = [GetType]().Assembly.Location
			' The buttons load their commands from a sibling assembly. For example,
			' "...\Addins\BravaRix.dll" becomes "...\Addins\PELLAREL_Xporter.dll". Replace is
			' case-sensitive, so a differently cased file name leaves this assembly's own path in
			' aName.
			Dim aName = strAssemblyLocation.Replace(strAddInAssemblyFile, strAssemblyFile)

			Dim Found1 As Boolean = False
			Dim Found2 As Boolean = False

			' Collect if panel was found
			Dim panel1 As RibbonPanel
			Dim strTabName As String = "PELLAREL Tools"
			Dim ribbonPanels As List(Of RibbonPanel) = Nothing, TabExisted As Boolean = True
			Dim UseAddInsTab As Boolean = False

			' GetRibbonPanels throws when the named tab does not exist, which is how a missing tab
			' is detected here.
			Try
				ribbonPanels = app.GetRibbonPanels(strTabName)
			Catch ex As Exception
				TabExisted = False
				Try
					app.CreateRibbonTab(strTabName)
					ribbonPanels = app.GetRibbonPanels(strTabName)
				Catch exx As Autodesk.Revit.Exceptions.InvalidOperationException
					ribbonPanels = app.GetRibbonPanels(Autodesk.Revit.UI.Tab.AddIns)
					' Remembered so that any panels created later go to the Add-Ins tab instead of
					' the custom tab.
					UseAddInsTab = True
				End Try
			End Try

			' Create four push buttons
			Dim pushButtonData As PushButtonData = New PushButtonData("Xporter", "Xporter", aName, strAssemblyXPclass)

			Dim pushButtonData1 As PushButtonData = New PushButtonData("Current", "Current", aName, strAssemblyXPclassCurrent)
			Dim pushButtonData2 As PushButtonData = New PushButtonData("Sheets", "Sheets", aName, strAssemblyXPclassSheet)
			Dim pushButtonData3 As PushButtonData = New PushButtonData("Views", "Views", aName, strAssemblyXPclassView)


			For Each panel In ribbonPanels
				' Names are upper-cased on both sides, so panel matching ignores case.
				Select Case panel.Name.ToUpper()
					Case strPanelName1.ToUpper()
						Found1 = True
						panel1 = panel
						' Add the 1st push button to the panel
						Dim pushButton As PushButton = CType(panel1.AddItem(pushButtonData), PushButton)
						pushButton.ToolTip = strTooltipMessage1
						pushButton.LargeImage = GetImageStream(strImageName1)
						pushButton.Image = GetImageStream(strImageName2)
						Dim h1 As New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
						pushButton.SetContextualHelp(h1)


					' The second panel gets the three shortcut buttons stacked vertically; the
					' loop stops here, so panels listed after it are not examined.
					Case strPanelName2.ToUpper()
						Found2 = True
						panel1 = panel
						' create vertical stacked buttons in the panel
						Dim allItems As List(Of RibbonItem) = panel1.AddStackedItems(pushButtonData1, pushButtonData2, pushButtonData3)
						Dim pushButtonA1 As PushButton = CType(allItems(0), PushButton)
						pushButtonA1.ToolTip = strTooltipMessageS1

						pushButtonA1.LargeImage = GetImageStream(strImageNameS2)
						pushButtonA1.Image = GetImageStream(strImageNameS2)
						Dim h2 As New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
						pushButtonA1.SetContextualHelp(h2)

						Dim pushButtonA2 As PushButton = CType(allItems(1), PushButton)
						pushButtonA2.ToolTip = strTooltipMessageP1

						pushButtonA2.LargeImage = GetImageStream(strImageNameP2)
						pushButtonA2.Image = GetImageStream(strImageNameP2)
						h2 = New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
						pushButtonA2.SetContextualHelp(h2)

						Dim pushButtonA3 As PushButton = CType(allItems(2), PushButton)
						pushButtonA3.ToolTip = strTooltipMessageV1

						pushButtonA3.LargeImage = GetImageStream(strImageNameV2)
						pushButtonA3.Image = GetImageStream(strImageNameV2)
						h2 = New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
						pushButtonA3.SetContextualHelp(h2)

						Exit For
				End Select
			Next


			' Each panel not found on the chosen tab is created now with the same buttons the loop
			' would have added, so both panels exist after this point.
			If Found1 = False Then
				' panel was not found so create one
				If UseAddInsTab = True Then
					panel1 = app.CreateRibbonPanel(Autodesk.Revit.UI.Tab.AddIns, strPanelName1)
				Else
					panel1 = app.CreateRibbonPanel(strTabName, strPanelName1)

				End If
				' An empty title on the main panel, while the shortcut panel below gets a short
				' title.
				panel1.Title = ""
				' Add the 1st push button to the panel
				Dim pushButton As PushButton = CType(panel1.AddItem(pushButtonData), PushButton)
				pushButton.ToolTip = strTooltipMessage1
				pushButton.LargeImage = GetImageStream(strImageName1)
				pushButton.Image = GetImageStream(strImageName2)
				Dim h1 As New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
				pushButton.SetContextualHelp(h1)

			End If

			If Found2 = False Then
                ' panel was not found so create one
                If UseAddInsTab = True Then
                    panel1 = app.CreateRibbonPanel(Autodesk.Revit.UI.Tab.AddIns, strPanelName2)
                Else
                    panel1 = app.CreateRibbonPanel(strTabName, strPanelName2)
                End If
                panel1.Title = strPanelTitle2
				Dim allItems As List(Of RibbonItem) = panel1.AddStackedItems _
				(pushButtonData1, pushButtonData2, pushButtonData3)

				Dim pushButtonA1 As PushButton = CType(allItems(0), PushButton)
				pushButtonA1.ToolTip = strTooltipMessageS1

				pushButtonA1.LargeImage = GetImageStream(strImageNameS2)
				pushButtonA1.Image = GetImageStream(strImageNameS2)
				Dim h1 As New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
				pushButtonA1.SetContextualHelp(h1)

				Dim pushButtonB As PushButton = CType(allItems(1), PushButton)
				pushButtonB.ToolTip = strTooltipMessageP1
				pushButtonB.LargeImage = GetImageStream(strImageNameP2)
				pushButtonB.Image = GetImageStream(strImageNameP2)
				h1 = New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
				pushButtonB.SetContextualHelp(h1)

                Dim pushButtonC As PushButton = CType(allItems(2), PushButton)
                pushButtonC.ToolTip = strTooltipMessageV1
                pushButtonC.LargeImage = GetImageStream(strImageNameV2)
                pushButtonC.Image = GetImageStream(strImageNameV2)
                h1 = New ContextualHelp(ContextualHelpType.Url, "http://help.vendor.example/support/xporter-interface-overview/")
                pushButtonC.SetContextualHelp(h1)
            End If

			' Read from the machine-level location, or its per-user VirtualStore mirror when not
			' running as administrator, with an empty default when nothing is stored.
			Dim updatefilepath As String = ReadReg(False, "Update", "Download File", "")

			' A blank path means no update is pending; a path to a file that no longer exists is
			' ignored and left in the registry.
			If updatefilepath.Trim <> "" Then
				'unzip
				If IO.File.Exists(updatefilepath) Then
					'  set to ask user to restart
					If unzipfile(My.Application.Info.DirectoryPath, updatefilepath) = True Then
						SaveReg(False, "Update", "Status", True)
						' Clearing the path only after a successful extraction keeps the same
						' archive from being installed again at the next startup.
						SaveReg(False, "Update", "Download File", "")
					Else
						' On failure the path is kept, so extraction is attempted again at the
						' next startup.
						SaveReg(False, "Update", "Status", False)
					End If
				End If
			End If
		Catch e As Exception
			' Errors from ribbon setup or the update step are swallowed here and reported to Revit
			' only as a failed startup.
			Return Result.Failed
		End Try
		Return Result.Succeeded
	End Function

	''' <summary>
	''' Loads an embedded PNG by its exact manifest resource name and returns its first frame. When
	''' no resource has that name the function ends without a Return and so yields Nothing, which
	''' leaves that button image unset.
	''' </summary>
	Private Function GetImageStream(ByVal ImageName As String) As ImageSource
		' must be png as set in project debug file with an embedded resource link to the file
		Dim s As IO.Stream = My.Application.GetType.Assembly.GetManifestResourceStream(ImageName)
		If s IsNot Nothing Then
			Dim decoder As New PngBitmapDecoder(s, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default)
			Return decoder.Frames(0)
		Else
		End If


	End Function

	''' <summary>
	''' Extracts the archive in two passes. The first pass checks every entry and throws before
	''' anything is written, so an archive with any entry outside the target folder leaves the
	''' folder untouched. The second pass overwrites existing files without asking. Any exception is
	''' shown in a message box and turns into False.
	''' </summary>
	Private Shared Function unzipfile(ByVal ZipExtractFolder As String, ByVal ZipFileToExtract As String) As Boolean
		Try
			Using zip As ZipFile = ZipFile.Read(ZipFileToExtract)
				Dim e As ZipEntry

				For Each e In zip
					If Not IsInsideFolder(ZipExtractFolder, e.FileName) Then
						Throw New InvalidDataException("Archive entry '" & e.FileName & "' lies outside the target folder.")
					End If
				Next e

				For Each e In zip
					e.Extract(ZipExtractFolder, ExtractExistingFileAction.OverwriteSilently)
				Next e
			End Using
		Catch ex As Exception
			MsgBox(ex.ToString, MsgBoxStyle.Critical)
			Return False
		End Try

		Return True
	End Function

	''' <summary>
	''' Resolves the entry against the base folder and checks that the result stays beneath it. The
	''' trailing separator keeps a sibling such as "C:\AppX\f" from matching root "C:\App". For
	''' example, root "C:\Addins\" with entry "..\x.dll" resolves to "C:\x.dll", which does not
	''' start with the root, so False. An empty or null base falls back to the current directory.
	''' </summary>
	Private Shared Function IsInsideFolder(ByVal baseFolder As String, ByVal entryName As String) As Boolean
		Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
		If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
			root &= Path.DirectorySeparatorChar
		End If
		Dim target As String = Path.GetFullPath(Path.Combine(root, entryName))
		' Ordinal case-insensitive comparison, since Windows file paths ignore case.
		Return target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
	End Function

	''' <summary>
	''' HKCU True writes under the current user's SOFTWARE\regpath\subpath. Otherwise administrators
	''' write under the machine hive, and other users write to the per-user VirtualStore copy of
	''' that machine path. A missing key is created, intermediate keys included, before the value is
	''' set. Boolean arguments arrive converted to the strings "True" or "False".
	''' </summary>
	Private Shared Sub SaveReg(ByVal HKCU As Boolean, ByVal subpath As String, ByVal keystr As String, ByVal regvalue As String)

		Dim parentKey As RegistryKey, rkApp As RegistryKey

		If HKCU = True Then
			rkApp = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & PELLARELXporterInit.regpath & "\" & subpath, True)
			If rkApp Is Nothing Then
				parentKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
				rkApp = parentKey.CreateSubKey(PELLARELXporterInit.regpath & "\" & subpath)
				parentKey.Close()
			End If
		Else
			Dim principal As WindowsPrincipal = New WindowsPrincipal(WindowsIdentity.GetCurrent())
			' The same administrator test is used in ReadReg, so a value written here is read back
			' from the same hive by the same user.
			If principal.IsInRole(WindowsBuiltInRole.Administrator) = False Then
				'User is NOT Admin
				rkApp = Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\" & PELLARELXporterInit.regpath & "\" & subpath, True)
				If rkApp Is Nothing Then
					parentKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\", True)
					rkApp = parentKey.CreateSubKey(PELLARELXporterInit.regpath & "\" & subpath)
					parentKey.Close()

				End If
			Else
				rkApp = Registry.LocalMachine.OpenSubKey("SOFTWARE\" & PELLARELXporterInit.regpath & "\" & subpath, True)
				If rkApp Is Nothing Then
					parentKey = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
					rkApp = parentKey.CreateSubKey(PELLARELXporterInit.regpath & "\" & subpath)
					parentKey.Close()
				End If
			End If
		End If
		' Always stored as a string value, whatever was passed by the caller.
		rkApp.SetValue(keystr, regvalue)
		rkApp.Close()
	End Sub
	''' <summary>
	''' Chooses the key exactly as SaveReg does but opens it read-only. A missing key or a missing
	''' value both return Defvalue, and the stored object is returned as a String.
	''' </summary>
	Private Shared Function ReadReg(ByVal HKCU As Boolean, ByVal subpath As String, ByVal keystr As String, Optional ByVal Defvalue As String = "") As String


		Dim regKey As RegistryKey
		'Return Default value if key does not exist.
		Dim retvalue As Object
		If HKCU = True Then
			regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & PELLARELXporterInit.regpath & "\" & subpath)
		Else
			Dim principal As WindowsPrincipal = New WindowsPrincipal(WindowsIdentity.GetCurrent())
			If principal.IsInRole(WindowsBuiltInRole.Administrator) = False Then
				'User is NOT Admin
				regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\" & PELLARELXporterInit.regpath & "\" & subpath)
			Else
				regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\" & PELLARELXporterInit.regpath & "\" & subpath)
			End If
		End If
		If regKey Is Nothing Then
			Return Defvalue
		Else
			If regKey.GetValue(keystr) Is Nothing Then
				retvalue = Defvalue
			Else
				retvalue = regKey.GetValue(keystr)
			End If
			' The key is closed only on this path; when it is missing there is nothing to close.
			regKey.Close()
			Return retvalue
		End If
	End Function
End Class
