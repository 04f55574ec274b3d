' Handles several main-window menu and control events: resetting send statuses, removing the
' current campaign and managing the attachment list. It also holds helpers that start or stop a
' Windows service. Campaign removal runs from the menu click through a Yes confirmation to
' DoUpdateEditAction, which drops the campaign's mail list table inside a transaction; only on
' success is NewCampaginForm(False) called. StartService and StopService first check
' IsServiceExisted and treat a missing service as success. They then poll the service status every
' two seconds until it reaches the target state or InfConstant.MELRANIX_WIN_SERVICE_WAIT_TIME
' seconds pass, and add a message to msgList on failure.
Imports Dalsadex.WinForms
Imports Dalsadex.WinForms.Controls
Imports System.Threading.Thread
Imports System.Threading
Imports System.Security.Cryptography

Imports System.EventArgs
Imports Infrastructure.Collection
Imports Infrastructure
Imports Infrastructure.ConnectionConfig
Imports MELRANIX.App.MELRANIXConfig
Imports Infrastructure.Collection.ReadOnlyArrayOfString
Imports Infrastructure.Mail
Imports Infrastructure.Mail.MailMerge
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.App.OptOut.Handler
Imports MELRANIX.App.Service
Imports Infrastructure.MapData
Imports Infrastructure.Application
Imports Infrastructure.SqlClient
Imports Infrastructure.Service
Imports Infrastructure.CustomException

Imports Infrastructure.Xml

Imports MELRANIX.WinsForm.Base
Imports MELRANIX.WinsForm.Common.Message
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Common.ValidationRules

Imports MELRANIX.App.Email.Handler
Imports MELRANIX.WinsForm.Base.BaseDataGrid
Imports System.Xml.Serialization
Imports Infrastructure.FileSystemUtility
Imports MELRANIX.App.Scheduling.Job
Imports System.Web.Mail
Imports System.ServiceProcess
Imports Infrastructure.Web.Email
Imports MELRANIX.WinsForm.Base.BaseForm
Imports System.Data.SqlClient
Namespace Main
    Partial Public Class MainForm
        Inherits BaseForm
        Implements ISearchListParent, ICallableApplication

#Region "form event"

        ''' <summary>
        ''' The three reset menus differ only in the status constant they pass to the shared
        ''' ResetSendStatus routine; this one passes the error status.
        ''' </summary>
        Private Sub MenuResetErrorToNotSend_Click(ByVal sender As System.Object, _
                                             ByVal e As System.EventArgs) Handles MenuResetErrorToNotSent.Click
            ResetSendStatus(InfConstant.STR_STATUS_ERROR)
        End Sub

#End Region

#Region "method"

        Private Sub LVAttachment_DoubleClick(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles LVAttachment.DoubleClick
            Dim fs As New FileSystemUtility
            Try
                Me.Cursor = Cursors.WaitCursor
                ' Only the first selected item is opened, and its Tag is what DisplayFile
                ' receives. With nothing selected, SelectedItems(0) throws and the Catch below
                ' ends the double-click quietly.
                fs.DisplayFile(Me.LVAttachment.SelectedItems(0).Tag)
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                ' The cursor is reset on failure as well, so the wait cursor never stays on after
                ' an error.
                Me.Cursor = Cursors.Default
            End Try
        End Sub


        Private Sub MenuFile_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles MenuFile.Click

        End Sub

        Private Sub MenuRemoveCampaign_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles MenuRemoveCampaign.Click
            Try

                ' Any exception raised while removing is logged and shown with the form's name
                ' instead of reaching the caller.
                RemoveCampagin()
            Catch ex As Exception
                MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns True only when DropMailListTable reports success for the ID in TxtCampaignID. An
        ''' exception is shown to the user and yields False.
        ''' </summary>
        Private Function DoUpdateEditAction() As Boolean
            Dim campaignHandler As New CampaignHandler(MELRANIXSession)
            Dim tran As AppTransaction = campaignHandler.Transaction
            tran.BeginTrans()

            ' The transaction is assigned back to the handler so the drop below runs inside it.
            campaignHandler.Transaction = tran
            Try

                If Not campaignHandler.DropMailListTable(Me.TxtCampaignID.Text) Then

                    tran.RollbackTrans()
                    DoUpdateEditAction = False
                Else
                    DoUpdateEditAction = True
                End If
                campaignHandler.Transaction.CommitTrans()
            Catch ex As Exception
                DoUpdateEditAction = False
                tran.RollbackTrans()

                MessageHelper.ShowException(ex)

            Finally
                ' Remove runs on every path, including after an exception.
                campaignHandler.Remove()
            End Try

        End Function

        Private Sub RemoveCampagin()

            ' Only an explicit Yes proceeds. No and Cancel both leave the campaign untouched.
            If MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(112), MessageBoxButtons.YesNoCancel) = _
                 Microsoft.VisualBasic.MsgBoxResult.Yes Then


                If DoUpdateEditAction() Then
                    ' Reached only after a successful drop, so a failed drop leaves the current
                    ' campaign on screen.
                    Call NewCampaginForm(False)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Returns True when the service is absent or already running. A start that does not reach
        ''' Running in time adds a message to msgList and returns False instead of throwing.
        ''' </summary>
        Protected Function StartService(ByRef msgList As MessageList) As Boolean
            If Not IsServiceExisted() Then Return True
            Try
                Dim sc As New ServiceController("PR-MMM Service")
                If IsNothing(sc) = False Then
                    Dim startTime As DateTime
                    Dim currentTime As DateTime
                    Dim elapsed As TimeSpan
                    If Not sc.Status = ServiceControllerStatus.Running Then
                        Call sc.Start()

                        startTime = DateTime.Now
                        ' Each pass tests elapsed time before refreshing and then sleeps two
                        ' seconds. With a limit of 10, passes start near 0, 2, 4, 6, 8 and 10
                        ' seconds, and the pass near 12 exits because the test is strictly greater
                        ' than.
                        Do
                            currentTime = DateTime.Now
                            elapsed = currentTime.Subtract(startTime)
                            If elapsed.TotalSeconds > InfConstant.MELRANIX_WIN_SERVICE_WAIT_TIME Then
                                Exit Do
                            End If

                            sc.Refresh()
                            Threading.Thread.Sleep(2000)

                            ' This status comes from the Refresh taken before the sleep. A change
                            ' during the sleep is seen on the next pass or by the final Refresh
                            ' below.
                            If sc.Status = ServiceControllerStatus.Running Then
                                Exit Do
                            End If
                        Loop
                        ' The final Refresh decides the outcome, so a service that reaches Running
                        ' just after the loop ends still counts as started.
                        sc.Refresh()
                        If Not sc.Status = ServiceControllerStatus.Running Then
                            msgList.AddMessage(MessageHelper.GetMessageText(107))
                            Return False
                        End If

                    End If
                End If
                Return True
            Catch ex As Exception
                StartService = False
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Any status other than Running, such as Paused or already Stopped, skips the stop and
        ''' returns True.
        ''' </summary>
        Protected Function StopService(ByRef msgList As MessageList) As Boolean
            If Not IsServiceExisted() Then Return True
            Try
                Dim sc As New ServiceController("PR-MMM Service")
                If IsNothing(sc) = False Then
                    Dim startTime As DateTime
                    Dim currentTime As DateTime
                    Dim elapsed As TimeSpan
                    If sc.Status = ServiceControllerStatus.Running Then
                        Call sc.Stop()
                        startTime = DateTime.Now
                        Do
                            currentTime = DateTime.Now
                            elapsed = currentTime.Subtract(startTime)
                            If elapsed.TotalSeconds > InfConstant.MELRANIX_WIN_SERVICE_WAIT_TIME Then
                                Exit Do
                            End If

                            sc.Refresh()
                            Threading.Thread.Sleep(2000)
                            If sc.Status = ServiceControllerStatus.Stopped Then
                                Exit Do
                            End If
                        Loop

                        sc.Refresh()

                        ' Only Stopped counts as success. A service stuck in StopPending after the
                        ' wait adds a message and returns False.
                        If Not sc.Status = ServiceControllerStatus.Stopped Then
                            msgList.AddMessage(MessageHelper.GetMessageText(106))
                            Return False
                        End If
                    End If
                End If
                Return True
            Catch ex As Exception
                StopService = False
                Throw ex
            End Try
        End Function

        Private Function IsServiceExisted() As Boolean
            Dim services() As ServiceController
            Dim service As ServiceController

            Try
                ' GetServices returns every installed service, and the loop below compares each
                ' ServiceName with the same literal used by StartService and StopService.
                services = ServiceController.GetServices()
            Catch ex As NotImplementedException
                ' Mono has no service manager to ask (its mono-service hosts are not listed).
                Return False
            End Try

            For Each service In services

                ' Only ServiceName is compared. A service whose display name matches but whose
                ' service name differs is not found.
                If service.ServiceName = "PR-MMM Service" Then
                    Return True
                End If
            Next
            Return False
        End Function


#End Region

        Private Sub MenuResetSentToNotSent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResetSentToNotSent.Click
            ResetSendStatus(InfConstant.STR_STATUS_SENT)
        End Sub

        Private Sub MenuResetIgnoreToNotSent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuResetIgnoreToNotSent.Click
            ResetSendStatus(InfConstant.STR_STATUS_IGNORE)
        End Sub


        Private Sub PopConnectionTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopConnectionTimer.Tick
            ' Each tick runs PopConnectionStartThread on a new thread, so the work stays off the
            ' UI thread. The thread is neither joined nor tracked here.
            Dim trd As New Threading.Thread(AddressOf PopConnectionStartThread)
            trd.Start()
        End Sub

        Private Sub LVAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Both builders fill the same context menu, mail-merge entries first and opt-out
            ' entries second.
            Me.BuildMailMergeMenu(Me.MailMergeContextMenu)
            Me.BuildOptOutMenu(Me.MailMergeContextMenu)
        End Sub

        Private Sub RadIgnore_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadIgnore.CheckedChanged
            ' Both radio buttons write the shared AttachmentIgnore flag: 1 here and 0 for the
            ' don't-send option. CheckedChanged also fires on uncheck, so the flag holds whatever
            ' the last raised event wrote.
            MELRANIXEmailHandler.AttachmentIgnore = 1
        End Sub

        Private Sub RadDontSend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadDontSend.CheckedChanged
            MELRANIXEmailHandler.AttachmentIgnore = 0
        End Sub

        Private Sub LVAttachment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LVAttachment.KeyDown
            If e.KeyCode = Keys.Delete Then

                ' Removing shrinks SelectedItems, so the loop runs from the last index down. With
                ' three items selected, indices 2, 1 and 0 each stay valid, whereas a forward loop
                ' would skip items or go out of range.
                For i As Integer = Me.LVAttachment.SelectedItems.Count - 1 To 0 Step -1
                    Me.LVAttachment.SelectedItems(i).Remove()

                Next
            End If

        End Sub


    End Class
End Namespace
