Imports HookLibrary
Imports Outlook = Microsoft.Office.Interop.Outlook

Namespace ElnetoInterfaceEngine.EventSelectors
    Public Enum EventSelectorType
        ''' <summary>
        ''' The only selector starts at 1, so 0 matches no selector.
        ''' </summary>
        FolderInboxEvent = 1
    End Enum
End Namespace

Namespace ElnetoInterfaceEngine
    ' What the engine calls on a module.
    Public Interface IModuleAPI
        ReadOnly Property Key As String
        ReadOnly Property RegistryName As String
        ReadOnly Property FriendlyName As String
        ReadOnly Property User As String
        ReadOnly Property Version As String
        ''' <summary>
        ''' Engine arrives as Object; CIMS keeps it as IEngineAPI on its first startup.
        ''' </summary>
        Function YSStartup(ByRef Engine As Object) As Integer
        Function YSShutdown() As Integer
        Function YSSendMessage(ByRef theMessage As String) As String
        Function YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer
        Function YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer
        Function YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer
        Function YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer
        ''' <summary>
        ''' CancelDefault is ByRef so the module can set it for the caller to read after the call.
        ''' </summary>
        Function YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer
        Function YSHotkeyAction(ByRef theHotkey As KeyStroke) As Integer
        ''' <summary>
        ''' Cancel and the folder ids are ByRef; the folder entry and store ids identify the folder
        ''' the item event came from.
        ''' </summary>
        Function YSItemEvent(ByRef EventSelector As EventSelectors.EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer
    End Interface

    ' What a module calls on the engine.
    Public Interface IEngineAPI
        ''' <summary>
        ''' The Outlook Application, typed as Object so modules bind to it late or cast it.
        ''' </summary>
        ReadOnly Property olApp As Object
        ''' <summary>
        ''' CIMS passes its own button ids here and later compares the id it receives in
        ''' YSButtonAction against them to tell its buttons apart.
        ''' </summary>
        Sub YSAddButtonExplorer(ByVal theModule As IModuleAPI, ByVal buttonId As Integer, ByVal iconId As Integer, ByVal caption As String, ByVal beginGroup As Boolean, ByVal explorer As Object, ByVal section As String, ByVal tag As String)
        Sub YSAddButtonInspector(ByVal theModule As IModuleAPI, ByVal buttonId As Integer, ByVal iconId As Integer, ByVal caption As String, ByVal beginGroup As Boolean, ByVal inspector As Object, ByVal section As String, ByVal tag As String)
        ''' <summary>
        ''' CIMS subscribes only while its AutomaticMode setting is nonzero.
        ''' </summary>
        Sub YSSubscribeToMultipleItemEvents(ByVal theModule As IModuleAPI, ByVal selector As EventSelectors.EventSelectorType, ByVal appTitle As String, ByVal section As String)
        ''' <summary>
        ''' Returns the target module's reply; CIMS sends "Print:" followed by a file path to
        ''' "AutoPrint".
        ''' </summary>
        Function YSSendMessageToModule(ByVal moduleName As String, ByVal message As String) As String
        ''' <summary>
        ''' A folder is located by its entry id together with its store id.
        ''' </summary>
        Function YSGetFolder(ByVal entryId As String, ByVal storeId As String) As Object
        Sub WriteToLog(ByVal theModule As IModuleAPI, ByVal functionName As String, ByVal message As String)
    End Interface

    ' A module's options page, shown by the engine; the host calls Apply to save a dirty page.
    Public Interface IModulePropAPI
        Sub SetHost(ByRef theHost As Object)
        ReadOnly Property Dirty As Boolean
        Sub Apply()
    End Interface
End Namespace
