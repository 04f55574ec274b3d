' Displays progress for work run by the main form, which feeds it through SetText, SetSuccessFail,
' SetValue, Increment, SetMaximum and Full. The Pause and Resume buttons flip m_isParse, swap
' which of the two buttons is visible, and stop or restart the main form's timers unless m_optout
' is set. Stop and OK set stopButtonClicked before closing, because the Closing handler cancels
' any close without that flag. Minimizing or pressing Hide sends the main form to the tray.
Option Strict On
Option Explicit On 

Namespace Common

	Public Class ProgressWindow
        Inherits MELRANIX.WinsForm.Base.BaseForm

        ''' <summary>
        ''' Set only by the one-argument constructor; the SizeChanged and Hide handlers check it for
        ''' Nothing before calling it.
        ''' </summary>
        Public m_objfrm As MELRANIX.WinsForm.Main.MainForm
        ''' <summary>
        ''' When True, the button handlers leave the main form's timers untouched; ExitForm resets
        ''' it to False on every exit.
        ''' </summary>
        Public m_optout As Boolean = False
        ''' <summary>
        ''' True while paused; DisableButton reads it to choose which of CmdParse and CmdResume to
        ''' show and which caption to use.
        ''' </summary>
        Public m_isParse As Boolean = False
        ''' <summary>
        ''' The Closing handler lets the form close only once this is True.
        ''' </summary>
        Public stopButtonClicked As Boolean = False
        ''' <summary>
        ''' Tooltip text comes from the MainLabel resources in the main form's assembly, not from
        ''' the inherited m_CommonLabel.
        ''' </summary>
        Private m_MainFormLabel As New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MELRANIX.WinsForm.Main.MainForm).Assembly)

		Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

		End Sub

		Public Sub New(ByVal frmMainForm As MELRANIX.WinsForm.Main.MainForm)
			MyBase.New()
			m_objfrm = frmMainForm
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        ''' <summary>
        ''' Load is handled twice: this handler resets the label and bar, and ProgressWindow_Load
        ''' sets the caption.
        ''' </summary>
        Private Sub ProgressWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Init()
        End Sub

        ''' <summary>
        ''' Visibility is swapped as a pair, so exactly one of Pause and Resume shows, and the
        ''' caption follows the state.
        ''' </summary>
        Public Sub DisableButton()
            If m_isParse = True Then
                Me.CmdParse.Visible = False
                Me.CmdResume.Visible = True
                Me.Text = Me.m_CommonLabel.GetString("LblParsing")
            Else
                Me.CmdResume.Visible = False
                Me.CmdParse.Visible = True
                Me.Text = Me.m_CommonLabel.GetString("LblProcessing")
            End If
        End Sub

        Private Sub ProgressWindow_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Try
                LoadLabel()
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub LoadLabel()
            Me.Text = Me.m_CommonLabel.GetString("LblProcessing")
        End Sub

		Private Sub Init()
			LblProgress.Text = ""
			PbrProgress.Value = 0
		End Sub

		Public Sub SetText(ByVal value As String)
			LblProgress.Text = value
			LblProgress.Refresh()
			Me.Refresh()
		End Sub

		Public Sub SetSuccessFail(ByVal value As String)
			LblSuccessFail.Text = value
			LblSuccessFail.Refresh()
			Me.Refresh()
		End Sub

		''' <summary>
		''' ProgressBar.Increment clamps the result to Minimum..Maximum, so overshooting stops at
		''' the end instead of throwing.
		''' </summary>
		Public Sub Increment(ByVal value As Integer)
			PbrProgress.Increment(value)
		End Sub

		''' <summary>
		''' Unlike Increment, assigning Value outside Minimum..Maximum throws
		''' ArgumentOutOfRangeException.
		''' </summary>
		Public Sub SetValue(ByVal value As Integer)
			PbrProgress.Value = value
		End Sub

		Public Sub Increment()
			Increment(1)
		End Sub

		Public Sub Loading()
		End Sub

		''' <summary>
		''' CInt throws OverflowException for values above Integer.MaxValue, for example 3000000000.
		''' </summary>
		Public Sub SetMaximum(ByVal value As Long)
			PbrProgress.Maximum = CInt(value)
		End Sub

		Public Sub LoadingThread()
		End Sub

		''' <summary>
		''' A value of 100 fills the bar only when Maximum is 100. A larger Maximum leaves the bar
		''' partly filled, and a smaller one makes this assignment throw.
		''' </summary>
		Public Sub Full()
			PbrProgress.Value = 100
		End Sub

        Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
            stopButtonClicked = True
            ExitForm()
        End Sub

        ''' <summary>
        ''' Close is reached only after callers set stopButtonClicked, so the Closing handler does
        ''' not cancel it. Resetting m_optout means the next run starts out not opted out.
        ''' </summary>
        Private Sub ExitForm()
            Try
                If Not m_optout Then
                    m_objfrm.m_timerChecker = False
                    m_objfrm.StopTimer()
                End If
                m_optout = False
                Me.Close()
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' A minimized progress window sends the whole application to the tray rather than staying
        ''' on the taskbar.
        ''' </summary>
        Private Sub ProgressWindow_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
            If WindowState = FormWindowState.Minimized Then
                If Not m_objfrm Is Nothing Then
                    m_objfrm.HideToTray()
                End If
            End If

        End Sub

        Private Sub CmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStop.Click
            stopButtonClicked = True
            ExitForm()
        End Sub

        ''' <summary>
        ''' Pausing stops both Timer1 and PopConnectionTimer on the main form.
        ''' </summary>
        Private Sub CmdParse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdParse.Click
            Try
                m_isParse = True
                DisableButton()
                If Not m_optout Then
                    m_objfrm.Timer1.Stop()
                    m_objfrm.PopConnectionTimer.Stop()
                End If
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Resuming restarts only PopConnectionTimer, not Timer1, and then calls SendEmail directly
        ''' to continue the work.
        ''' </summary>
        Private Sub CmdResume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdResume.Click
            Try
                m_isParse = False
                DisableButton()
                If Not m_optout Then
                    m_objfrm.PopConnectionTimer.Start()
                    m_objfrm.SendEmail()
                End If

            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' This also blocks the title-bar close box and any Close call made before Stop or OK set
        ''' the flag.
        ''' </summary>
        Private Sub ProgressWindow_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            If Not stopButtonClicked Then
                e.Cancel = True
            End If
        End Sub

        Private Sub CmdHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdHide.Click
            Try
                If Not m_objfrm Is Nothing Then
                    m_objfrm.HideToTray()
                End If
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' The tooltip is reassigned on every mouse move over the button, reading the resource
        ''' string each time; the handlers below follow the same pattern.
        ''' </summary>
        Private Sub CmdHide_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdHide.MouseMove
            Try
                ToolTip.SetToolTip(Me.CmdHide, m_MainFormLabel.GetString("ToolTipHide"))
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub CmdParse_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdParse.MouseMove
            Try
                ToolTip.SetToolTip(Me.CmdParse, m_MainFormLabel.GetString("ToolTipPause"))
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub CmdStop_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdStop.MouseMove
            Try
                ToolTip.SetToolTip(Me.CmdStop, m_MainFormLabel.GetString("ToolTipStop"))
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub CmdOK_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdOK.MouseMove
            Try
                ToolTip.SetToolTip(Me.CmdOK, m_MainFormLabel.GetString("ToolTipOK"))
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub

        Private Sub CmdResume_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CmdResume.MouseMove
            Try
                ToolTip.SetToolTip(Me.CmdResume, m_MainFormLabel.GetString("ToolTipResume"))
            Catch ex As Exception
                Message.MessageHelper.ShowExceptionWithLog(ex, Name, ex.Message)
            End Try
        End Sub
    End Class

End Namespace
