' A search dialog for its parent form. Clicking search runs Validation and, if it passes, DoSearch
' under a wait cursor. Double-clicking the result grid, or pressing Enter in it, hands the form
' and the caller ID back to the parent through SearchResultReturnAction and then closes the form.
' Subclasses supply the checks and the query by overriding Validation and DoSearch.
Imports MELRANIX.WinsForm.Common
Namespace Base
    Partial Public Class BaseSearchListForm

        ' Parent form object - used to return search result back
        Protected m_ParentForm As ISearchListParent
        ''' <summary>
        ''' Passed back unchanged with each result, so one parent can tell which of its requests
        ''' opened this search.
        ''' </summary>
        Protected m_CallerID As String

        ''' <summary>
        ''' Controls both the double-click and the Enter-key return. Only the session constructor
        ''' sets it to True; the parameterless constructor leaves it False.
        ''' </summary>
        Protected CloseOnDoubleClick As Boolean

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
        End Sub

        Public Sub New(ByVal session As MELRANIXSession, ByVal parentForm As ISearchListParent, ByVal callerID As String)

            MyBase.New(session)

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            m_ParentForm = parentForm
            m_CallerID = callerID
            CloseOnDoubleClick = True
        End Sub

        Private Sub BaseSearchListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            InitSearchListLabels()
            Me.SizeGripStyle = Windows.Forms.SizeGripStyle.Hide
        End Sub

        Private Sub InitSearchListLabels()
            Me.CmdSearch.Text = m_CommonLabel.GetString("LblSearch")
            Me.CmdClose.Text = m_CommonLabel.GetString("LblClose")
            Me.DgSearchResult.CaptionText = m_CommonLabel.GetString("LblSearchResult")
        End Sub

        Private Sub CmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSearch.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                If Validation() Then
                    DoSearch()
                End If

            Catch ex As System.Exception
                ' Exceptions from Validation or DoSearch are shown and logged here instead of
                ' propagating. Finally restores the cursor in both cases.
                Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Protected Overridable Function Validation() As Boolean
            ' By default every search is accepted. An override returns False to skip DoSearch.
            Return True
        End Function

        Protected Overridable Sub DoSearch()

        End Sub

        Private Sub CmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdClose.Click
            Me.Close()
        End Sub

        Private Sub DgSearchResult_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgSearchResult.DoubleClick
            If Me.CloseOnDoubleClick Then
                ' Passes the form itself, so the parent can read the selection before Close runs.
                m_ParentForm.SearchResultReturnAction(Me, Me.m_CallerID)
                Me.Close()
            End If
        End Sub

        Private Sub DgSearchResult_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DgSearchResult.KeyPress
            If Me.CloseOnDoubleClick Then
                ' Enter (carriage return) has the same effect as a double-click.
                If e.KeyChar = BaseForm.TRIGGER_ACTION_KEY Then
                    m_ParentForm.SearchResultReturnAction(Me, Me.m_CallerID)
                    Me.Close()
                End If
            End If
        End Sub

    End Class
End Namespace
