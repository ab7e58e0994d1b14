' Stand-in for the Revit host's API: Revit is a host program that is not rebuilt. It holds only the
' members that PELLARELXporterInit calls. The ribbon keeps its tabs and panels in memory, and a
' dialog's event arguments record the result that a handler overrides it with.
Imports System.Windows.Media

Namespace Autodesk.Revit.Attributes
    Public Enum TransactionMode
        Manual
    End Enum

    Public Enum RegenerationOption
        Manual
    End Enum

    <AttributeUsage(AttributeTargets.Class)>
    Public Class TransactionAttribute
        Inherits Attribute

        Public Sub New(mode As TransactionMode)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class RegenerationAttribute
        Inherits Attribute

        Public Sub New([option] As RegenerationOption)
        End Sub
    End Class
End Namespace

Namespace Autodesk.Revit.Exceptions
    Public Class InvalidOperationException
        Inherits System.InvalidOperationException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace

Namespace Autodesk.Revit.UI
    Public Enum Result
        Failed = -1
        Succeeded = 0
    End Enum

    Public Enum Tab
        AddIns
    End Enum

    Public Enum TaskDialogResult
        Close = 8
    End Enum

    Public Enum ContextualHelpType
        Url
    End Enum

    Public Interface IExternalApplication
        Function OnStartup(application As UIControlledApplication) As Result
        Function OnShutdown(application As UIControlledApplication) As Result
    End Interface

    Public Class UIApplication
    End Class

    Public Class ContextualHelp
        Public Sub New(helpType As ContextualHelpType, helpPath As String)
        End Sub
    End Class

    Public Class PushButtonData
        Public Sub New(name As String, text As String, assemblyName As String, className As String)
        End Sub
    End Class

    Public Class RibbonItem
        Public Property ToolTip As String
    End Class

    Public Class PushButton
        Inherits RibbonItem
        Public Property LargeImage As ImageSource
        Public Property Image As ImageSource
        Public Property ContextualHelp As ContextualHelp

        Public Sub SetContextualHelp(help As ContextualHelp)
            ContextualHelp = help
        End Sub
    End Class

    Public Class RibbonPanel
        Public ReadOnly Property Name As String
        Public Property Title As String

        Friend Sub New(name As String)
            Me.Name = name
            Title = name
        End Sub

        Public Function AddItem(data As PushButtonData) As RibbonItem
            Return New PushButton()
        End Function

        Public Function AddStackedItems(data1 As PushButtonData, data2 As PushButtonData, data3 As PushButtonData) As List(Of RibbonItem)
            Return New List(Of RibbonItem) From {AddItem(data1), AddItem(data2), AddItem(data3)}
        End Function
    End Class

    Public Class UIControlledApplication
        Private Const AddInsTabName As String = "Add-Ins"
        Private ReadOnly tabs As New Dictionary(Of String, List(Of RibbonPanel)) From {{AddInsTabName, New List(Of RibbonPanel)}}

        Public Event DialogBoxShowing As EventHandler(Of Events.DialogBoxShowingEventArgs)

        ''' <summary>Throws for a tab that does not exist yet.</summary>
        Public Function GetRibbonPanels(tabName As String) As List(Of RibbonPanel)
            If Not tabs.ContainsKey(tabName) Then
                Throw New ArgumentException("There is no tab named """ & tabName & """.", NameOf(tabName))
            End If
            Return New List(Of RibbonPanel)(tabs(tabName))
        End Function

        Public Function GetRibbonPanels(tab As Tab) As List(Of RibbonPanel)
            Return GetRibbonPanels(AddInsTabName)
        End Function

        Public Sub CreateRibbonTab(tabName As String)
            If tabs.ContainsKey(tabName) Then
                Throw New Exceptions.InvalidOperationException("The tab """ & tabName & """ already exists.")
            End If
            tabs.Add(tabName, New List(Of RibbonPanel))
        End Sub

        Public Function CreateRibbonPanel(tabName As String, panelName As String) As RibbonPanel
            Dim panel As New RibbonPanel(panelName)
            GetRibbonPanels(tabName)
            tabs(tabName).Add(panel)
            Return panel
        End Function

        Public Function CreateRibbonPanel(tab As Tab, panelName As String) As RibbonPanel
            Return CreateRibbonPanel(AddInsTabName, panelName)
        End Function
    End Class
End Namespace

Namespace Autodesk.Revit.UI.Events
    Public Class DialogBoxShowingEventArgs
        Inherits EventArgs
        Public Property Result As Integer = -1

        Public Function OverrideResult(resultCode As Integer) As Boolean
            Result = resultCode
            Return True
        End Function
    End Class

    Public Class TaskDialogShowingEventArgs
        Inherits DialogBoxShowingEventArgs
        Public ReadOnly Property Message As String

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class
End Namespace
