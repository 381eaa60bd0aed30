''' <summary>
''' Automatic-rename options form: the user picks a date pattern and a time pattern, a file name
''' template made of keywords, and whether existing files may be overwritten. All values are kept
''' with SaveSetting/GetSetting under the application title and the "IMS" section. Load fills the
''' combo boxes with preset patterns, restores the saved values or their defaults, centers the form
''' and sets every caption from m_langStrings. LangStrings is read during Load, so it must be
''' assigned before the form is shown for captions to come from it. The exit button writes
''' everything back and closes. The validate button tries the combined pattern on the current time.
''' </summary>
Friend Class frmRenameOptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Caption source set through LangStrings. SetControlsWithLocalStrings looks entries up in it
    ''' by numeric ID.
    ''' </summary>
    Private m_langStrings As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Setting names for the two pattern parts. Load reads and cmdExit_Click writes under these
    ''' same names, so a change to one side alone loses the saved value.
    ''' </summary>
    Dim m_prefDateFormat As String = "DateFormat"
    Dim m_prefTimeFormat As String = "TimeFormat"

    ''' <summary>
    ''' Closing through this button is the only shown path that saves. Date and time are stored
    ''' separately so Load can restore each combo box. The joined pattern is also stored under its
    ''' own key: "MM/dd/yyyy" and "h:mm tt" are stored as "MM/dd/yyyy h:mm tt".
    ''' </summary>
    Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
        Dim strDateTimeFormat As String

        strDateTimeFormat = cboDateFormat.Text & " " & cboTimeFormat.Text
        IMS.IMSShared.GlobalShared.WriteToLog("SaveEmail", "dateformat " & strDateTimeFormat)

        SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", m_prefDateFormat, cboDateFormat.Text)
        SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", m_prefTimeFormat, cboTimeFormat.Text)
        ' CStr of CheckState writes "1" when checked and "0" when unchecked. Load treats only 0 as
        ' unchecked.
        SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", "OverwriteWanted", CStr(chkOverwriteWanted.CheckState))
        SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", "AutomaticRenameDateTimeFormat", strDateTimeFormat)
        SaveSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", "AutomaticRenameKeywords", txtTemplateFileName.Text)

        Close()

    End Sub

    ''' <summary>
    ''' Round trip check: the current time is formatted with the pattern, parsed back with CDate and
    ''' formatted again. A pattern therefore passes only if its output can also be read back as a
    ''' date.
    ''' </summary>
    Private Sub btnValidateFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnValidateFormat.Click
        Dim strFormat, strDateTime As String
        Dim strNewDate As String
        Dim dateReturn As Date
        Dim answer As Microsoft.VisualBasic.MsgBoxResult

        strFormat = cboDateFormat.Text & " " & cboTimeFormat.Text
        ' Any error from the format, parse or reformat steps below lands in Err instead of being
        ' raised, and the message then says that the format is not valid.
        On Error Resume Next
        Err.Clear()

        ' Custom .NET format strings copy most unknown characters literally. Mistakes in the
        ' pattern usually surface at the CDate step rather than here.
        strNewDate = Now.ToString(strFormat)
        dateReturn = CDate(strNewDate)

        ' The displayed value comes from the parsed-back date, not from Now. Parts the pattern
        ' drops, such as seconds, are missing from the shown result.
        strDateTime = Format(dateReturn, strFormat)

        ' Err is checked once, after all three steps. An error in any of them reports its
        ' description, because the statements that follow it still run.
        If Err.Number <> 0 Then
            answer = MsgBox("This is not a valid format.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, _
                "Invalid Format")
        Else
            answer = MsgBox("This is a valid format.  Current date and time in that format: " & strDateTime, MsgBoxStyle.OkOnly, _
                "Valid Format")
        End If

        ' Clears the error so it does not stay in Err after this handler returns.
        Err.Clear()

    End Sub

    Public Property LangStrings() As Microsoft.VisualBasic.Collection
        Get
            Return m_langStrings
        End Get
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            m_langStrings = value
        End Set
    End Property


    ''' <summary>
    ''' The order matters: values are loaded first, then the form is centered, then captions are
    ''' applied.
    ''' </summary>
    Private Sub frmRenameOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' These are only presets. Text is later assigned the saved value directly, which need not
        ' be one of these items.
        cboDateFormat.Items.Add("M/d/yy")
        cboDateFormat.Items.Add("d/M/yy")
        cboDateFormat.Items.Add("MM/dd/yy")
        cboDateFormat.Items.Add("dd/MM/yy")
        cboDateFormat.Items.Add("MMM dd, yyyy")
        cboDateFormat.Items.Add("dd MMM, yyyy")
        cboDateFormat.Items.Add("ddd, MMM dd, yyyy")
        cboDateFormat.Items.Add("ddd, dd MMM, yyyy")
        cboDateFormat.Items.Add("M/d/yyyy")
        cboDateFormat.Items.Add("d/M/yyyy")
        cboDateFormat.Items.Add("MM/dd/yyyy")
        cboDateFormat.Items.Add("dd/MM/yyyy")

        ' "MM/dd/yyyy" is used when no date pattern has been saved yet. The time combo uses "h:mm
        ' tt" the same way.
        cboDateFormat.Text = GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", m_prefDateFormat, "MM/dd/yyyy")

        cboTimeFormat.Items.Add("h:mm:ss tt")
        cboTimeFormat.Items.Add("hh:mm:ss tt")
        cboTimeFormat.Items.Add("h:mm tt")
        cboTimeFormat.Items.Add("hh:mm tt")
        cboTimeFormat.Items.Add("H:mm:ss")
        cboTimeFormat.Items.Add("HH:mm:ss")
        cboTimeFormat.Items.Add("H:mm")
        cboTimeFormat.Items.Add("HH:mm")

        cboTimeFormat.Text = GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", m_prefTimeFormat, "h:mm tt")

        ' The template holds keywords in angle brackets. The default names a file from the subject
        ' and the received date.
        txtTemplateFileName.Text = GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", "AutomaticRenameKeywords", "<subject> - <received date>")

        Dim overwriteWanted As Integer
        ' GetSetting returns a string, which is converted to Integer here. The default "1" leaves
        ' the box checked on first use.
        overwriteWanted = GetSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle(), "IMS", "OverwriteWanted", "1")
        If overwriteWanted = 0 Then
            chkOverwriteWanted.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            chkOverwriteWanted.Checked = True
        End If

        ElnetoShared.CYSUtil.YSUtil_CenterForm(Me)

        SetControlsWithLocalStrings()

    End Sub

    ''' <summary>
    ''' Each caption is fetched by a numeric ID from m_langStrings. The IDs are not consecutive, so
    ''' each line carries its own ID.
    ''' </summary>
    Private Sub SetControlsWithLocalStrings()
        Me.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 151)
        Me.cmdExit.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 152)
        Me.FrameRenameOptions.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 153)
        Me.lblInstructions.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 154)


        Me.lblTemplateFilename.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 155)
        Me.FrameKeywords.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 156)
        Me.lblKeywordAttachmentName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 157)

        Me.lblKeywordSubject.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 159)
        Me.lblKeywordSenderName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 160)
        Me.lblKeywordSenderAddress.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 161)

        Me.lblKeywordTo.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 183)


        Me.lblKeywordReceivedDate.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 162)

        Me.FrameExamples.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 163)
        Me.lblExamples.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 164)

        Me.lblExample1.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 165)
        Me.lblExample1TemplateFileName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 166)
        ' The example template and result boxes are filled with fixed localized text. They are not
        ' computed from the template the user enters.
        Me.txtExample1TemplateFilename.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 167)
        Me.lblExample1ResultingFileName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 168)
        Me.txtExample1ResultingFileName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 169)

        Me.lblExample2.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 170)
        Me.lblExample2TemplateFileName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 171)
        Me.txtExample2TemplateFileName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 172)
        Me.lblExample2ResultingFileName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 173)
        Me.txtExample2ResultingFileName.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 174)

        Me.chkOverwriteWanted.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 279)

        Me.btnValidateFormat.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 281)
        Me.lblDateFormat.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 287)
        Me.lblTimeFormat.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 288)
        Me.grpDateTimeFormat.Text = ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 289)

    End Sub


    Private Sub lblKeywordReceivedDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblKeywordReceivedDate.Click

    End Sub

    Private Sub lblKeywordSenderName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblKeywordSenderName.Click

    End Sub

    Private Sub lblKeywordSubject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblKeywordSubject.Click

    End Sub

    Private Sub lblKeywordAttachmentName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblKeywordAttachmentName.Click

    End Sub

    Private Sub FrameKeywords_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameKeywords.Enter

    End Sub

    Private Sub lblTemplateFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTemplateFilename.Click

    End Sub

    Private Sub lblInstructions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInstructions.Click

    End Sub

    Private Sub FrameRenameOptions_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FrameRenameOptions.Enter

    End Sub
End Class
