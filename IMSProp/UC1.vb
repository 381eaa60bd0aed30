' Declares a Windows Forms user control that is exposed to COM under a fixed ProgId and implements
' IModulePropAPI. It holds the option controls for post-processing messages, PDF output, exception
' handling, running a program and categorizing emails. The constructor builds the child controls
' through InitializeComponent, and Dispose releases the component container before the base
' control. Private fields hold the host object, state flags, text collections, a keystroke, and an
' exception folder's entry and store identifiers.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Imports ElnetoShared
Imports ElnetoInterfaceEngine

Imports HookLibrary
Imports Outlook = Microsoft.Office.Interop.Outlook

Imports C1.Win.C1Command
Imports C1.Win.C1Input

Imports System.Security.Permissions


<System.Runtime.InteropServices.ProgId("UC1_NET.UC1")> _
Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements ElnetoInterfaceEngine.IModulePropAPI

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every WithEvents control field stays Nothing until InitializeComponent assigns it, so any
    ''' code that touches those fields must run after this call.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The Finally block makes the base control release its own resources even when disposing
        ' the component container throws.
        Try
            ' Disposing is False when the call comes from the finalizer, and then other managed
            ' objects may already be finalized, so the container is only disposed on an explicit
            ' Dispose.
            If Disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents fields, assigning a new control to one detaches the
    ''' Handles-clause event handlers from the old control and attaches them to the new one.
    ''' </summary>
    Friend WithEvents optPostProcessDelete As System.Windows.Forms.RadioButton
    Friend WithEvents optPostProcessMarkAsUnread As System.Windows.Forms.RadioButton
    Friend WithEvents optPostProcessMarkAsRead As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents grpPDFGenerationOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cboCompressionLevel As C1.Win.C1List.C1Combo
    Friend WithEvents C1SuperLabel2 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cboPDFVersion As C1.Win.C1List.C1Combo
    Friend WithEvents C1SuperLabel1 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents C1DockingTabPage3 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkAccountNameWanted As System.Windows.Forms.CheckBox
    Friend WithEvents chkRawAttachmentsAlwaysWanted As System.Windows.Forms.CheckBox
    Friend WithEvents grpExceptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkIncludeFailedAttachments As System.Windows.Forms.CheckBox
    Friend WithEvents chkExceptionsSuppressSuccessPromptsWanted As System.Windows.Forms.CheckBox
    Friend WithEvents chkExceptionSuppressWarningsWanted As System.Windows.Forms.CheckBox
    Friend WithEvents txtExceptionMoveFolder As C1.Win.C1Input.C1TextBox
    Friend WithEvents cmdExceptionChooseFolder As C1.Win.C1Input.C1Button
    Friend WithEvents chkExceptionMoveWanted As System.Windows.Forms.CheckBox
    Friend WithEvents lblExceptionInstructions As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents chkIncludeMailboxName As System.Windows.Forms.CheckBox
    Friend WithEvents cmdExecuteBrowseForProgram As C1.Win.C1Input.C1Button
    Friend WithEvents txtExecuteCommandLine As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkExecute As System.Windows.Forms.CheckBox
    Friend WithEvents chkPageNumbersWanted As System.Windows.Forms.CheckBox
    Friend WithEvents optPaperSizeA4 As System.Windows.Forms.RadioButton
    Friend WithEvents optPaperSizeLetter As System.Windows.Forms.RadioButton
    Friend WithEvents lblIncludeEmailWithAttachments As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cboIncludeEmailPosition As C1.Win.C1List.C1Combo
    Friend WithEvents chkIncludeEmailWithAttachments As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveEmailHeader As System.Windows.Forms.CheckBox
    Friend WithEvents cboDOSCommands As C1.Win.C1List.C1Combo
    Friend WithEvents txtDOSDestinationPath As C1.Win.C1Input.C1TextBox
    Friend WithEvents cmdBrowseForDOSCommand As C1.Win.C1Input.C1Button
    Friend WithEvents optDOSCommand As System.Windows.Forms.RadioButton
    Friend WithEvents optManualCommand As System.Windows.Forms.RadioButton
    Friend WithEvents grpExecuteProgramOptions As System.Windows.Forms.GroupBox
    Friend WithEvents frmCategorizeEmails As System.Windows.Forms.GroupBox
    Friend WithEvents cboPrintEmailStatus As C1.Win.C1List.C1Combo
    Friend WithEvents C1SuperLabel3 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents C1SuperLabel4 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents C1SuperLabel5 As C1.Win.C1SuperTooltip.C1SuperLabel
    Friend WithEvents cboAssignCategory As C1.Win.C1List.C1Combo
    Friend WithEvents chkAutomaticallyMonitor As System.Windows.Forms.CheckBox

#End Region

    ''' <summary>
    ''' Typed as Object, so members called on the host are bound late, and a member the host lacks
    ''' fails only at run time.
    ''' </summary>
    Private m_host As Object
    ''' <summary>
    ''' These Boolean flags start False, and the String fields below start Nothing until they are
    ''' assigned.
    ''' </summary>
    Private m_isDirty As Boolean
    Private m_initializing As Boolean
    Private m_manualSetting As Boolean
    Private m_lastHotHelp As String
    Private m_errorState As String
    ''' <summary>
    ''' Both Collection fields are Nothing until created. A VB Collection is indexed from 1, and its
    ''' string keys match without regard to case.
    ''' </summary>
    Private m_helpTexts As Microsoft.VisualBasic.Collection
    Private m_langStrings As Microsoft.VisualBasic.Collection
    Private m_hotkeyKeystroke As HookLibrary.KeyStroke
    Private m_needToWarn As Boolean
    Private m_synchronizeFolderList As Microsoft.VisualBasic.Collection
    Private m_exceptionMoveFolderEntryId As String
    Private m_exceptionMoveFolderStoreId As String

    ''' <summary>
    ''' Returns the handle of the active window attached to the calling thread's message queue, or
    ''' zero when that thread has none, so callers must treat 0 as no window.
    ''' </summary>
    Private Declare Function GetActiveWindow Lib "user32" () As Integer
End Class
