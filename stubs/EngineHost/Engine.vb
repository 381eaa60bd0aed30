' Stands in for the Outlook add-in engine (the maker's host program, not rebuilt): what a module calls
' on it. It keeps the buttons and subscriptions, logs through CLog and prints messages to other modules.
Imports ElnetoInterfaceEngine
Imports ElnetoInterfaceEngine.EventSelectors
Imports ElnetoShared
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class Engine
    Implements IEngineAPI

    Public Class Button
        Public Id As Integer, Caption As String, Kind As String
    End Class

    Public Class Subscription
        Public [Module] As IModuleAPI, Selector As EventSelectorType
    End Class

    Public ReadOnly App As New Outlook.Application
    Public ReadOnly Buttons As New List(Of Button)
    Public ReadOnly Subscriptions As New List(Of Subscription)

    Public ReadOnly Property olApp As Object Implements IEngineAPI.olApp
        Get
            Return App
        End Get
    End Property

    Public Sub YSAddButtonExplorer(theModule As IModuleAPI, buttonId As Integer, iconId As Integer, caption As String, beginGroup As Boolean, explorer As Object, section As String, tag As String) Implements IEngineAPI.YSAddButtonExplorer
        AddButton(buttonId, caption, "explorer")
    End Sub

    Public Sub YSAddButtonInspector(theModule As IModuleAPI, buttonId As Integer, iconId As Integer, caption As String, beginGroup As Boolean, inspector As Object, section As String, tag As String) Implements IEngineAPI.YSAddButtonInspector
        AddButton(buttonId, caption, "inspector")
    End Sub

    ' One button per id: a second add with the same id (another open) keeps the first.
    Private Sub AddButton(id As Integer, caption As String, kind As String)
        If Buttons.Any(Function(b) b.Id = id) Then Exit Sub
        Buttons.Add(New Button With {.Id = id, .Caption = caption, .Kind = kind})
        Console.WriteLine("button " & id & ": " & caption & " (" & kind & ")")
    End Sub

    Public Sub YSSubscribeToMultipleItemEvents(theModule As IModuleAPI, selector As EventSelectorType, appTitle As String, section As String) Implements IEngineAPI.YSSubscribeToMultipleItemEvents
        If Subscriptions.Any(Function(s) s.Module Is theModule And s.Selector = selector) Then Exit Sub
        Subscriptions.Add(New Subscription With {.Module = theModule, .Selector = selector})
        Console.WriteLine("subscribed: " & theModule.RegistryName & " to " & selector.ToString())
    End Sub

    ' No other module runs here: the message is printed and answered "noerror".
    Public Function YSSendMessageToModule(moduleName As String, message As String) As String Implements IEngineAPI.YSSendMessageToModule
        Console.WriteLine("to " & moduleName & ": " & message)
        Return "noerror"
    End Function

    Public Function YSGetFolder(entryId As String, storeId As String) As Object Implements IEngineAPI.YSGetFolder
        Return App.GetNamespace("MAPI").GetFolderFromID(entryId, storeId)
    End Function

    Public Sub WriteToLog(theModule As IModuleAPI, functionName As String, message As String) Implements IEngineAPI.WriteToLog
        Call New CLog().SaveMessage(theModule.RegistryName, functionName, message, False)
    End Sub

    Public Shared ReadOnly Property LogFile As String
        Get
            Return YSUtil_GetAppDataFolder(False) & "Elneto.log"
        End Get
    End Property
End Class
