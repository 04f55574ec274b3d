Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.License
Imports MELRANIX.WinsForm.Common.Message
Imports MELRANIX.WinsForm.Common.Validator
Imports MELRANIX.WinsForm.OnlineValidationWS

Namespace Main
''' <summary>
''' Licence screen: loads stored registration data, checks it locally and online, writes it back,
''' and either hands control to the caller form or closes it.
''' </summary>
Public Class LicenseInfoForm
    Inherits MELRANIX.WinsForm.Base.BaseForm

    Public Sub New(ByVal session As MELRANIXSession)
        MyBase.New(session)

        'Turn on XP Visual Style
        Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'This constructor is only called from Frontpage
    Public Sub New(ByVal callerForm As DispatcherForm, ByVal session As MELRANIXSession)
        ' Keeps the caller so that closing this form can also close the caller, and OK can move it
        ' to its next page.
        MyBase.New(session)

        m_CallerForm = callerForm
        'Turn on XP Visual Style
        Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Labels are looked up by key in the MainLabel resources of the assembly that holds MainForm.
    ''' </summary>
    Private m_MainFormLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)

    Private m_CallerForm As DispatcherForm
    ''' <summary>
    ''' Starts True, so any close closes the caller as well; only a successful OK clears it.
    ''' </summary>
    Private m_QuitSystem As Boolean = True 'This flag is used when user click "Close" button

    ''' <summary>
    ''' LoadLabel must run before LoadDetail, because LoadDetail replaces the raw expiry template
    ''' with the formatted text.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            'Change cursor as WaitCursor
            Cursor = Cursors.WaitCursor

            'Load label from resource file
            LoadLabel()

            'Load detail information
            LoadDetail()

            'Enable/Disable control
            EnableControls()

            'Set the max length for some control based on DB
            SetControlMaxLength()

            'Focus on "Serial Number"
            TxtLiveSN.Focus()

            'Change cursor as default
            Cursor = Cursors.Default
        Catch exp As Exception
            Dim v_RegInfo As New LicenseRegInfo
            ' Register is read from a new LicenseRegInfo, not the stored one; when it is 0 the
            ' error is not shown, but the cursor is still reset.
            If v_RegInfo.Register <> 0 Then
                Common.Message.MessageHelper.ShowExceptionWithLog(exp, Me.Name, exp.Message)
            End If
            'Change cursor as default
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub EnableControls()

        'RegistrationName should be editable even it could not be edited in live version.

        'Hardware Info is disabled because it can not be changed.
        TxtHardwareInfo.Enabled = False

    End Sub

    Private Sub LoadDetail()
        'Get data
        Dim v_RegInfo As New LicenseRegInfo
        ' An empty result leaves the expiry label blank rather than showing the template with
        ' nothing in it.
        Dim v_Expire As String = Infrastructure.Formatter.ReplaceNullString(LicenseManager.GetDaysToExpire())
        v_RegInfo = LicenseManager.GetRegInfo()

        TxtLiveSN.Text = v_RegInfo.LiveSN
        TxtRegistrationName.Text = v_RegInfo.RegistrationName
        TxtContactPhone.Text = v_RegInfo.ContactPhone
        TxtContactEmail.Text = v_RegInfo.ContactEmail
        TxtActivationCode.Text = v_RegInfo.EncryptedActivationCode
        ' Tag keeps the code as loaded so WriteToReg can tell whether the user changed it.
        TxtActivationCode.Tag = v_RegInfo.EncryptedActivationCode

        TxtFax.Text = v_RegInfo.Fax
        ' Read from the machine each time, not from the stored data; it is sent with the
        ' activation request.
        TxtHardwareInfo.Text = Infrastructure.HardwareInfoUtility.GetHardDiskVolumeSN()
        '2008/11/06 FA-104 Short date format for log and sub-forms in UI - Start
        If String.Compare(v_Expire, "") <> 0 Then
            ' The resource text is a format string, e.g. "{0} days to expire" with "30" gives "30
            ' days to expire".
            LblDayToExpire.Text = String.Format(m_MainFormLabel.GetString("LblDaysToExpire"), v_Expire)
        Else
            LblDayToExpire.Text = ""
        End If
        '2008/11/06 FA-104 Short date format for log and sub-forms in UI - End

        If Val(v_RegInfo.Register) = 0 Then
            ' The label stays hidden when not registered; its text is still set below.
            LblVersionType.Visible = False
        End If
        Dim v_FailedVal As String = Infrastructure.Security.Cryptor.Decrypt("FAILED_KEY_HERE_", LicenseManager.GetRegInfo().FailedOnlineCount)
        Dim v_ExpiredVal As String = Infrastructure.Security.Cryptor.Decrypt("EXPIRED_KEY_HERE", LicenseManager.GetRegInfo().ExpiredFlag)

        ' The first match wins, so Sponsor outranks Trial and Trial outranks Live; if none match,
        ' the label keeps the template from LoadLabel.
        If LicenseManager.IsSponsorVersion() Then
            LblVersionType.Text = String.Format(m_MainFormLabel.GetString("LblVersionType"), m_MainFormLabel.GetString("LblISponsor"))
        ElseIf LicenseManager.IsTrialVersion() Then
            LblVersionType.Text = String.Format(m_MainFormLabel.GetString("LblVersionType"), m_MainFormLabel.GetString("LblITrial"))
        ElseIf LicenseManager.IsLiveVersion() Then
            LblVersionType.Text = String.Format(m_MainFormLabel.GetString("LblVersionType"), m_MainFormLabel.GetString("LblILive"))
        End If

    End Sub

    Private Sub LoadLabel()

        Me.Text = m_MainFormLabel.GetString("LblLicenseInfo")
        LblRegInfo.Text = m_MainFormLabel.GetString("LblRegInfo")
        LblDayToExpire.Text = m_MainFormLabel.GetString("LblDaysToExpire")
        LblVersionType.Text = m_MainFormLabel.GetString("LblVersionType")

        LblRegistrationName.Text = m_MainFormLabel.GetString("LblRegistrationName")
        LblContactEmail.Text = m_MainFormLabel.GetString("LblContactEmail")
        LblContactPhone.Text = m_MainFormLabel.GetString("LblContactPhone")
        LblFax.Text = m_MainFormLabel.GetString("LblFax")
        LblActivationCode.Text = m_MainFormLabel.GetString("LblActivationCode")
        LblHardwareInfo.Text = m_MainFormLabel.GetString("LblHardwareInfo")
        LblLiveSN.Text = m_CommonLabel.GetString("LblSN")
        CmdClose.Text = m_CommonLabel.GetString("LblClose")
        CmdOK.Text = m_CommonLabel.GetString("LblOk")
        CmdRequest.Text = m_MainFormLabel.GetString("LblRequestActivationCode")
        CmdOnlineValidation.Text = m_MainFormLabel.GetString("LblSubscriptionOnlineValidation")
    End Sub

    Private Sub CmdRequest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRequest.Click

        Dim v_MessageList As New MessageList

        '1, Make the validation as a method, and reuse this method in Vaidate button
        RequestValidation(v_MessageList)
        ' A request needs serial number, name and a valid email; phone, fax and code may be empty.
        If Not v_MessageList.IsEmpty Then
            MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Alert, v_MessageList)
        Else

            '2, Web site for Request activation code
            Dim v_WebSiteForActiveCode = LicenseManager.GetOnlineServerAddress()


            ' Each value is URL-encoded so that spaces or "&" in a field cannot split the query
            ' string; lang_code is the UI culture name, e.g. "en-US".
            Try

                'Encode our parameters to be on the safe side
                Dim v_Url As String = "http://" + v_WebSiteForActiveCode + _
                                                     "/OnlineValidation/GenActivationCode.aspx?sn=" + _
                                                     System.Web.HttpUtility.UrlEncode(Me.TxtLiveSN.Text) + _
                                                     "&registration_name=" + _
                                                     System.Web.HttpUtility.UrlEncode(Me.TxtRegistrationName.Text) + _
                                                     "&contact_email=" + _
                                                     System.Web.HttpUtility.UrlEncode(Me.TxtContactEmail.Text) + _
                                                     "&contact_phone=" + _
                                                     System.Web.HttpUtility.UrlEncode(Me.TxtContactPhone.Text) + _
                                                     "&fax=" + _
                                                     System.Web.HttpUtility.UrlEncode(Me.TxtFax.Text) + _
                                                     "&hardware_info=" + _
                                                     System.Web.HttpUtility.UrlEncode(Me.TxtHardwareInfo.Text) + _
                                                     "&activation_code=" + _
                                                     System.Web.HttpUtility.UrlEncode(Me.TxtActivationCode.Text) + _
                                                     "&product_code=" + _
                                                     System.Web.HttpUtility.UrlEncode("001") + _
                                                     "&lang_code=" + _
                                                     System.Web.HttpUtility.UrlEncode(System.Threading.Thread.CurrentThread.CurrentUICulture.Name)


                'Prevent crash when the customer choose the X button of Hardware Info Dialog.
                If String.Compare(Infrastructure.Formatter.ReplaceNullString(v_Url), "") <> 0 Then

                    ' Hands the URL to the desktop, which opens it in the default browser; a failure
                    ' is logged below, not thrown.
                    Call New Infrastructure.FileSystemUtility().OpenWithDesktop(v_Url)

                End If

            Catch exp As Exception

                MessageHelper.ShowExceptionWithLog(exp, Me.Name, exp.Message)

            End Try

        End If
    End Sub

    Private Sub WriteToReg()

        ' Every field is stored before the change check below, so an edited code is already saved
        ' whatever the user answers.
        LicenseManager.UpdateLiveSN(TxtLiveSN.Text)
        LicenseManager.UpdateRegistrationName(TxtRegistrationName.Text)
        LicenseManager.UpdateContactEmail(TxtContactEmail.Text)
        LicenseManager.UpdateContactPhone(TxtContactPhone.Text)
        LicenseManager.UpdateFax(TxtFax.Text)
        LicenseManager.UpdateActivationCode(TxtActivationCode.Text)
        ' Marks the product as registered; LoadDetail hides the edition label while this is 0.
        LicenseManager.UpdateRegister("1")

        ' Case-insensitive compare against the code loaded at start; if it changed and the user
        ' answers Yes, End stops the whole application at once.
        If String.Compare(TxtActivationCode.Text, TxtActivationCode.Tag, True) <> 0 Then
            'Using localized messages from MessageHelper
            If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(106), MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
                End
            End If
        End If

    End Sub

    Private Function Validation() As Boolean
        Dim v_IsSuccess As Boolean = False
        Dim vMessageList As New MessageList

        '1, Validate the validation information
        'Make the validation as a method, and reuse this method in Vaidate button
        RequestValidation(vMessageList)

        '2, Validate the activation code and expire date
        If Not LicenseManager.IsValidActivationCode(TxtActivationCode.Text) Then
            ' The ElseIf chain adds at most one of 104, 105 or 107, the first that applies.
            vMessageList.AddMessage(MessageHelper.GetMessageText(104))
        ElseIf LicenseManager.IsExpire(TxtActivationCode.Text) Then
            vMessageList.AddMessage(MessageHelper.GetMessageText(105))
        ElseIf LicenseManager.IsExceedFailedOnlineLimit() Then
            vMessageList.AddMessage(MessageHelper.GetMessageText(107))
        End If

        If Not vMessageList.IsEmpty Then
            MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Alert, vMessageList)
            Return False
        Else
            Return True
        End If


    End Function

    Private Sub RequestValidation(ByRef v_MessageList As MELRANIX.WinsForm.Common.Message.MessageList)
        ' Messages are appended to the caller's list; an empty list afterwards means all three
        ' fields passed.
        ChkEmpty(TxtLiveSN.Text, m_CommonLabel.GetString("LblSN"), v_MessageList)
        ChkEmpty(Me.TxtRegistrationName.Text, m_MainFormLabel.GetString("LblRegistrationName"), v_MessageList)
        chkEmail(Me.TxtContactEmail.Text, m_MainFormLabel.GetString("LblContactEmail"), True, v_MessageList, Nothing)
    End Sub

    Private Sub RegisterForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'When "OK" button is clicked, it will exit and go to next page
        If m_CallerForm IsNot Nothing AndAlso m_QuitSystem Then

            ' Closing the caller ends the flow; OK clears m_QuitSystem first to keep it open.
            m_CallerForm.Close()

        End If
    End Sub

    'Do nothing just quit the system
    Private Sub CmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdClose.Click

        ' Goes through RegisterForm_Closing, which also closes the caller because m_QuitSystem is
        ' still True.
        Me.Close()

    End Sub

    Private Sub CmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOK.Click

        Dim v_MessageList As New MessageList

        'Basic check
        'Make the validation as a method, and reuse this method in Vaidate button
        RequestValidation(v_MessageList)

        If Not v_MessageList.IsEmpty Then
            MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Alert, v_MessageList)
            Return
        End If

        'Try Online Validation
        'Get Offline/Onlint validation into a method which can also be reuse
        Dim v_ValidationResult As ValidationResult
        ' The online check runs first; if it fails, nothing is checked locally and nothing is
        ' written.
        v_ValidationResult = LicenseManager.OnlineValidation(TxtActivationCode.Text, TxtLiveSN.Text)

        If Not v_ValidationResult.Success Then

            Dim v_Messages As New MessageList

            For v_Index As Integer = 0 To v_ValidationResult.Errors.Length - 1

                'This adds the returned error message to the existing list
                v_Messages.AddMessage(v_ValidationResult.Errors(v_Index))

            Next

            'This always displays validation error messages when the
            'reason for this code being here is error messages were
            'returned from the validation routines.
            MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Exception, v_Messages)

            Return

        End If


        'Validation
        Me.Cursor = Cursors.WaitCursor

        'Call the validation function at entire application level.
        If Validation() Then
            '1, Write all information including activation code to registry
            WriteToReg()

            '2, Go to the next form
            If m_CallerForm IsNot Nothing Then
                ' Hidden first so the caller's next page is not shown behind this form.
                Me.Hide()
                ' Must be cleared before Close below, or RegisterForm_Closing would close the
                ' caller too.
                m_QuitSystem = False
                m_CallerForm.GoNextPage(Me.Name)

            End If

            Me.Close()

        End If

        ' Also reached when Validation fails and the form stays open.
        Me.Cursor = Cursors.Default


    End Sub


    Public Sub SetControlMaxLength()

        '2004/08/01 Change max text length as 255 across forms.
        TxtRegistrationName.MaxLength = 255
        ' MaxLength limits typing only; text set in code, as LoadDetail does, is not cut.
        TxtContactPhone.MaxLength = 255
        TxtContactEmail.MaxLength = 255
        TxtFax.MaxLength = 255
        TxtActivationCode.MaxLength = 255
        '2005/08/25 Because Serial Number change to Varchar(50)
        'The max length is changed as 50 as designed
        TxtLiveSN.MaxLength = 50
    End Sub

    '2004/07/31
    'Add new button to validation if it is live version
    'it will confirm the data is online validated in EPA login page.
    Private Sub CmdOnlineValidation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOnlineValidation.Click

        Dim v_ValidationResult As ValidationResult
        Dim v_MessageList As New MessageList

        'Basic check
        RequestValidation(v_MessageList)

        If Not v_MessageList.IsEmpty Then
            MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Alert, v_MessageList)
            Return
        End If


        'Get Offline/Onlint validation into a method which can also be reuse
        v_ValidationResult = LicenseManager.OnlineValidation(TxtActivationCode.Text, TxtLiveSN.Text)

        If Not v_ValidationResult.Success Then

            Dim v_Messages As New MessageList

            For v_Index As Integer = 0 To v_ValidationResult.Errors.Length - 1

                v_Messages.AddMessage(v_ValidationResult.Errors(v_Index))

            Next

            MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Exception, v_Messages)

        Else
            '2, As server can not get the hardware info, ask client to validate online again
            If v_ValidationResult.Success Then
                ' May end the application if the activation code changed and the user confirms.
                WriteToReg()

                ' Reloads from storage so the expiry days and edition show the data just written.
                LoadDetail()

                MessageHelper.ShowMsg(Infrastructure.Web.UI.ScreenMessage.ScreenMessageType.Information, MessageHelper.GetMessageText(108))

            End If
        End If

    End Sub

End Class
End Namespace
