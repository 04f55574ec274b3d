' Builds the column header captions for the campaign detail grid, and handles leaving the
' application from the Exit menu. LoadDefaultGridHeaderName writes fixed captions into the shared
' m_CampaignDtlHeaderRO. It fills the thirty custom captions from m_MainFormLabel when the first
' one is unset, then swaps any custom caption that still equals its m_lblCustomer value for the
' resource text. ExitApplication asks for confirmation, then closes m_CallerForm and this form and
' hides ntfSystemInfo; MenuExit_Click calls it, and toolbar clicks go to FunctionCmd by button
' position.
Imports MELRANIX.WinsForm.Common.Message

Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign
Imports Infrastructure
Imports Infrastructure.Application
Imports System.Resources
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.Form
Imports Dalsadex.WinForms
Imports MELRANIX.WinsForm.Base

Namespace Main
    Partial Public Class MainForm
        Inherits BaseForm
        Implements ISearchListParent, ICallableApplication
#Region " Declare form parameter "
        ''' <summary>
        ''' Caption strings copied into the header object by LoadDefaultGridHeaderName: dSubscribed
        ''' feeds FLD_SUBSCRIBE, dUserName feeds FLD_USER_NAME and dMarkDead feeds FLD_DEAD_EMAIL.
        ''' </summary>
        Private dSubscribed As String
        Private dUserName As String
        Private dMarkDead As String
        ''' <summary>
        ''' Header row object that LoadDefaultGridHeaderName edits in place and returns; it must be
        ''' assigned before that call, since the With block writes its members straight away and a
        ''' Nothing value fails on the first assignment.
        ''' </summary>
        Public m_CampaignDtlHeaderRO As CampaignDtlRO
        ''' <summary>
        ''' Source of the LblCustom1 to LblCustom30 captions; ResourceManager.GetString returns
        ''' Nothing for a key it cannot find, so a missing key leaves that caption Nothing.
        ''' </summary>
        Dim m_MainFormLabel As Resources.ResourceManager

        ''' <summary>
        ''' Form closed together with this one when the user confirms exit; it must be assigned
        ''' before ExitApplication runs.
        ''' </summary>
        Private m_CallerForm As DispatcherForm
        ''' <summary>
        ''' Set True before the Close calls in ExitApplication, so it already reads True while they
        ''' run; set False again when the user declines.
        ''' </summary>
        Private m_DirectExit As Boolean

        ''' <summary>
        ''' Per-column values compared with FLD_CUSTOM_1 to FLD_CUSTOM_30; a caption equal to its
        ''' value is replaced with the resource text for that column.
        ''' </summary>
        Private m_lblCustomer1 As String
        Private m_lblCustomer2 As String
        Private m_lblCustomer3 As String
        Private m_lblCustomer4 As String
        Private m_lblCustomer5 As String
        Private m_lblCustomer6 As String
        Private m_lblCustomer7 As String
        Private m_lblCustomer8 As String
        Private m_lblCustomer9 As String
        Private m_lblCustomer10 As String
        Private m_lblCustomer11 As String
        Private m_lblCustomer12 As String
        Private m_lblCustomer13 As String
        Private m_lblCustomer14 As String
        Private m_lblCustomer15 As String
        Private m_lblCustomer16 As String
        Private m_lblCustomer17 As String
        Private m_lblCustomer18 As String
        Private m_lblCustomer19 As String
        Private m_lblCustomer20 As String
        Private m_lblCustomer21 As String
        Private m_lblCustomer22 As String
        Private m_lblCustomer23 As String
        Private m_lblCustomer24 As String
        Private m_lblCustomer25 As String
        Private m_lblCustomer26 As String
        Private m_lblCustomer27 As String
        Private m_lblCustomer28 As String
        Private m_lblCustomer29 As String
        Private m_lblCustomer30 As String

#End Region

        ''' <summary>
        ''' Sets the five fixed captions on every call, then settles the custom captions in two
        ''' passes: a bulk fill from resources when the first one is unset, then a per-column swap
        ''' of captions that match the stored m_lblCustomer values.
        ''' </summary>
        Private Function LoadDefaultGridHeaderName() As CampaignDtlRO
            With m_CampaignDtlHeaderRO
                .FLD_SUBSCRIBE = dSubscribed
                .FLD_EMAIL = dEmail
                .FLD_USER_NAME = dUserName
                .FLD_STATUS = dStatus
                .FLD_DEAD_EMAIL = dMarkDead
                ' Only FLD_CUSTOM_1 is tested. If it is Nothing, all thirty custom captions come
                ' from resources; otherwise none are filled here, even if a later one is Nothing.
                If m_CampaignDtlHeaderRO.FLD_CUSTOM_1 Is Nothing Then
                    .FLD_CUSTOM_1 = m_MainFormLabel.GetString("LblCustom1")
                    .FLD_CUSTOM_2 = m_MainFormLabel.GetString("LblCustom2")
                    .FLD_CUSTOM_3 = m_MainFormLabel.GetString("LblCustom3")
                    .FLD_CUSTOM_4 = m_MainFormLabel.GetString("LblCustom4")
                    .FLD_CUSTOM_5 = m_MainFormLabel.GetString("LblCustom5")
                    .FLD_CUSTOM_6 = m_MainFormLabel.GetString("LblCustom6")
                    .FLD_CUSTOM_7 = m_MainFormLabel.GetString("LblCustom7")
                    .FLD_CUSTOM_8 = m_MainFormLabel.GetString("LblCustom8")
                    .FLD_CUSTOM_9 = m_MainFormLabel.GetString("LblCustom9")
                    .FLD_CUSTOM_10 = m_MainFormLabel.GetString("LblCustom10")
                    .FLD_CUSTOM_11 = m_MainFormLabel.GetString("LblCustom11")
                    .FLD_CUSTOM_12 = m_MainFormLabel.GetString("LblCustom12")
                    .FLD_CUSTOM_13 = m_MainFormLabel.GetString("LblCustom13")
                    .FLD_CUSTOM_14 = m_MainFormLabel.GetString("LblCustom14")
                    .FLD_CUSTOM_15 = m_MainFormLabel.GetString("LblCustom15")
                    .FLD_CUSTOM_16 = m_MainFormLabel.GetString("LblCustom16")
                    .FLD_CUSTOM_17 = m_MainFormLabel.GetString("LblCustom17")
                    .FLD_CUSTOM_18 = m_MainFormLabel.GetString("LblCustom18")
                    .FLD_CUSTOM_19 = m_MainFormLabel.GetString("LblCustom19")
                    .FLD_CUSTOM_20 = m_MainFormLabel.GetString("LblCustom20")
                    .FLD_CUSTOM_21 = m_MainFormLabel.GetString("LblCustom21")
                    .FLD_CUSTOM_22 = m_MainFormLabel.GetString("LblCustom22")
                    .FLD_CUSTOM_23 = m_MainFormLabel.GetString("LblCustom23")
                    .FLD_CUSTOM_24 = m_MainFormLabel.GetString("LblCustom24")
                    .FLD_CUSTOM_25 = m_MainFormLabel.GetString("LblCustom25")
                    .FLD_CUSTOM_26 = m_MainFormLabel.GetString("LblCustom26")
                    .FLD_CUSTOM_27 = m_MainFormLabel.GetString("LblCustom27")
                    .FLD_CUSTOM_28 = m_MainFormLabel.GetString("LblCustom28")
                    .FLD_CUSTOM_29 = m_MainFormLabel.GetString("LblCustom29")
                    .FLD_CUSTOM_30 = m_MainFormLabel.GetString("LblCustom30")
                End If

                ' Per-column swap, repeated for columns 2 to 30, each pairing FLD_CUSTOM_n with
                ' m_lblCustomern and key LblCustomn. For example, if both FLD_CUSTOM_1 and
                ' m_lblCustomer1 hold "Custom A", the caption becomes the LblCustom1 text, while
                ' "Region" would stay. Adding a column needs a field, a resource key and a block
                ' like this one.
                If .FLD_CUSTOM_1 = m_lblCustomer1 Then
                    .FLD_CUSTOM_1 = m_MainFormLabel.GetString("LblCustom1")
                End If

                If .FLD_CUSTOM_2 = m_lblCustomer2 Then
                    .FLD_CUSTOM_2 = m_MainFormLabel.GetString("LblCustom2")
                End If

                If .FLD_CUSTOM_3 = m_lblCustomer3 Then
                    .FLD_CUSTOM_3 = m_MainFormLabel.GetString("LblCustom3")
                End If

                If .FLD_CUSTOM_4 = m_lblCustomer4 Then
                    .FLD_CUSTOM_4 = m_MainFormLabel.GetString("LblCustom4")
                End If

                If .FLD_CUSTOM_5 = m_lblCustomer5 Then
                    .FLD_CUSTOM_5 = m_MainFormLabel.GetString("LblCustom5")
                End If

                If .FLD_CUSTOM_6 = m_lblCustomer6 Then
                    .FLD_CUSTOM_6 = m_MainFormLabel.GetString("LblCustom6")
                End If

                If .FLD_CUSTOM_7 = m_lblCustomer7 Then
                    .FLD_CUSTOM_7 = m_MainFormLabel.GetString("LblCustom7")
                End If

                If .FLD_CUSTOM_8 = m_lblCustomer8 Then
                    .FLD_CUSTOM_8 = m_MainFormLabel.GetString("LblCustom8")
                End If

                If .FLD_CUSTOM_9 = m_lblCustomer9 Then
                    .FLD_CUSTOM_9 = m_MainFormLabel.GetString("LblCustom9")
                End If

                ' The same pattern continues without blank lines from column 11 onward; keep the
                ' number in the field, the property and the resource key in step when editing.
                If .FLD_CUSTOM_10 = m_lblCustomer10 Then
                    .FLD_CUSTOM_10 = m_MainFormLabel.GetString("LblCustom10")
                End If
                If .FLD_CUSTOM_11 = m_lblCustomer11 Then
                    .FLD_CUSTOM_11 = m_MainFormLabel.GetString("LblCustom11")
                End If
                If .FLD_CUSTOM_12 = m_lblCustomer12 Then
                    .FLD_CUSTOM_12 = m_MainFormLabel.GetString("LblCustom12")
                End If
                If .FLD_CUSTOM_13 = m_lblCustomer13 Then
                    .FLD_CUSTOM_13 = m_MainFormLabel.GetString("LblCustom13")
                End If
                If .FLD_CUSTOM_14 = m_lblCustomer14 Then
                    .FLD_CUSTOM_14 = m_MainFormLabel.GetString("LblCustom14")
                End If
                If .FLD_CUSTOM_15 = m_lblCustomer15 Then
                    .FLD_CUSTOM_15 = m_MainFormLabel.GetString("LblCustom15")
                End If
                If .FLD_CUSTOM_16 = m_lblCustomer16 Then
                    .FLD_CUSTOM_16 = m_MainFormLabel.GetString("LblCustom16")
                End If
                If .FLD_CUSTOM_17 = m_lblCustomer17 Then
                    .FLD_CUSTOM_17 = m_MainFormLabel.GetString("LblCustom17")
                End If
                If .FLD_CUSTOM_18 = m_lblCustomer18 Then
                    .FLD_CUSTOM_18 = m_MainFormLabel.GetString("LblCustom18")
                End If
                If .FLD_CUSTOM_19 = m_lblCustomer19 Then
                    .FLD_CUSTOM_19 = m_MainFormLabel.GetString("LblCustom19")
                End If
                If .FLD_CUSTOM_20 = m_lblCustomer20 Then
                    .FLD_CUSTOM_20 = m_MainFormLabel.GetString("LblCustom20")
                End If
                If .FLD_CUSTOM_21 = m_lblCustomer21 Then
                    .FLD_CUSTOM_21 = m_MainFormLabel.GetString("LblCustom21")
                End If
                If .FLD_CUSTOM_22 = m_lblCustomer22 Then
                    .FLD_CUSTOM_22 = m_MainFormLabel.GetString("LblCustom22")
                End If
                If .FLD_CUSTOM_23 = m_lblCustomer23 Then
                    .FLD_CUSTOM_23 = m_MainFormLabel.GetString("LblCustom23")
                End If
                If .FLD_CUSTOM_24 = m_lblCustomer24 Then
                    .FLD_CUSTOM_24 = m_MainFormLabel.GetString("LblCustom24")
                End If
                If .FLD_CUSTOM_25 = m_lblCustomer25 Then
                    .FLD_CUSTOM_25 = m_MainFormLabel.GetString("LblCustom25")
                End If
                If .FLD_CUSTOM_26 = m_lblCustomer26 Then
                    .FLD_CUSTOM_26 = m_MainFormLabel.GetString("LblCustom26")
                End If
                If .FLD_CUSTOM_27 = m_lblCustomer27 Then
                    .FLD_CUSTOM_27 = m_MainFormLabel.GetString("LblCustom27")
                End If
                If .FLD_CUSTOM_28 = m_lblCustomer28 Then
                    .FLD_CUSTOM_28 = m_MainFormLabel.GetString("LblCustom28")
                End If
                If .FLD_CUSTOM_29 = m_lblCustomer29 Then
                    .FLD_CUSTOM_29 = m_MainFormLabel.GetString("LblCustom29")
                End If
                If .FLD_CUSTOM_30 = m_lblCustomer30 Then
                    .FLD_CUSTOM_30 = m_MainFormLabel.GetString("LblCustom30")
                End If
            End With

            ' Returns the same instance held in m_CampaignDtlHeaderRO, so the caller and this form
            ' share any later changes to it.
            Return m_CampaignDtlHeaderRO
        End Function

#Region "Form Event"

        ''' <summary>
        ''' Returns True only when the user answers Yes; the prompt text is message 35 from
        ''' MessageHelper, and the answer is compared with MsgBoxResult.Yes.
        ''' </summary>
        Private Function ExitApplication() As Boolean
            If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(35), MessageBoxButtons.YesNo) = MsgBoxResult.Yes Then
                ' The flag is set before either Close so that it already holds True when the close
                ' work runs.
                m_DirectExit = True
                ' The caller form is closed first and this form second, so both are closing before
                ' the method returns True.
                m_CallerForm.Close()
                Me.Close()
                ' Hidden last, after both forms have been asked to close.
                ntfSystemInfo.Visible = False
                Return True
            Else
                ' Declining leaves both forms open and clears the flag, undoing the True set by
                ' MenuExit_Click.
                m_DirectExit = False
                Return False
            End If
        End Function

        Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
            ' The flag is True while the confirmation dialog is open; ExitApplication then sets it
            ' again from the user's answer, and the Boolean result is not used here.
            m_DirectExit = True
            Me.ExitApplication()
        End Sub

#End Region
#Region " Toolbar and menu control "
        Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
            ' Dispatch depends on button order: the clicked button's position in ToolBar1.Buttons,
            ' counted from zero, selects the command. For example, the third button sends 2, so
            ' reordering or inserting buttons changes which command each one runs.
            FunctionCmd(ToolBar1.Buttons.IndexOf(e.Button))
        End Sub

#End Region
    End Class
End Namespace
