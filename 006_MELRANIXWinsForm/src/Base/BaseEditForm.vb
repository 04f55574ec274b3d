' Runs a record-maintenance screen as a small state machine over five named modes: enquiry query,
' enquiry edit, add edit, update edit and enquiry search. Toolbar clicks and menu clicks both pass
' a command index to FunctionCmd. FunctionCmd calls an overridable Do...Action hook and, only when
' it returns True, moves to a new mode through an Exe...Mode method. Each Exe...Mode method stores
' the mode in m_FuncMode, lets RefreshBaseComponents enable the toolbar buttons and menu items and
' set the status text for that mode, and then calls the matching Do...Mode hook. Derived forms
' supply the real work by overriding these hooks; the base versions do nothing or return True. On
' load the labels are set, SetAllNull runs and the form enters enquiry query mode.
Imports MELRANIX.WinsForm.Common.Message
Imports Infrastructure.Web.UI
Imports MenuItem = System.Windows.Forms.MenuItem
Imports System.Resources

Namespace Base

    Public Class BaseEditForm
        Inherits BaseForm

#Region "Const"

        'define const about Func Mode
        Public Const PRG_ENQUIRY_QUERY_MODE As String = "DoEnquiryQueryMode"
        ''' <summary>
        ''' Only the five ...MODE constants are ever stored in m_FuncMode here, and every Select
        ''' Case compares m_FuncMode against them by string value, so each value must stay distinct
        ''' from the others.
        ''' </summary>
        Public Const PRG_ENQUIRY_EDIT_MODE As String = "EnquiryEditMode"
        Public Const PRG_ENQUIRY_QUERY_ACTION As String = "EnquiryQueryAction"
        Public Const PRG_ENQUIRY_SEARCH_MODE As String = "EnquirySearchMode"

        Public Const PRG_ADD_QUERY_ACTION As String = "AddQueryAction"
        Public Const PRG_ADD_EDIT_MODE As String = "AddEditMode"
        Public Const PRG_ADD_EDIT_ACTION As String = "AddEditAction"
        Public Const PRG_CANCEL_ADD_EDIT_MODE_ACTION As String = "CancelAddEditModeAction"

        Public Const PRG_UPDATE_QUERY_ACTION As String = "UpdateQueryAction"
        Public Const PRG_UPDATE_EDIT_MODE As String = "UpdateEditMode"
        Public Const PRG_UPDATE_EDIT_ACTION As String = "UpdateEditAction"
        Public Const PRG_CANCEL_UPDATE_EDIT_MODE_ACTION As String = "CancelUpdateEditModeAction"

        Public Const PRG_DELETE_EDIT_ACTION As String = "DeleteEditAction"

        'define const about ToolBar Command
        Public Const FTB_CMD_IDX_ADD As Integer = 0
        ''' <summary>
        ''' These values are positions in FuncToolBar.Buttons, because FuncToolBar_ButtonClick
        ''' passes the clicked button's IndexOf result straight to FunctionCmd; reordering the
        ''' buttons changes which command a click runs.
        ''' </summary>
        Public Const FTB_CMD_IDX_EDIT As Integer = 1
        Public Const FTB_CMD_IDX_DELETE As Integer = 2
        Public Const FTB_CMD_IDX_SAVE As Integer = 3
        Public Const FTB_CMD_IDX_CANCEL As Integer = 4
        Public Const FTB_CMD_IDX_PREVIEW As Integer = 5
        Public Const FTB_CMD_IDX_PRINT As Integer = 6
        Public Const FTB_CMD_IDX_RETURN As Integer = 7
        Public Const FTB_CMD_IDX_QUIT As Integer = 8

        'define const about Menu ITEM level 0
        Public Const MI_PM_IDX_FUNC As Integer = 0

        'define const about Menu Item Level 1
        Public Const MI_FM_IDX_ADD As Integer = 0
        ''' <summary>
        ''' Menu positions differ from toolbar positions after index 7: the divider takes position
        ''' 8, so Quit is 9 in the menu but 8 on the toolbar. The menu click handlers pass FTB_
        ''' constants, not these, to FunctionCmd.
        ''' </summary>
        Public Const MI_FM_IDX_EDIT As Integer = 1
        Public Const MI_FM_IDX_DELETE As Integer = 2
        Public Const MI_FM_IDX_SAVE As Integer = 3
        Public Const MI_FM_IDX_CANCEL As Integer = 4
        Public Const MI_FM_IDX_PREVIEW As Integer = 5
        Public Const MI_FM_IDX_PRINT As Integer = 6
        Public Const MI_FM_IDX_RETURN As Integer = 7
        Public Const MI_FM_IDX_FUNC_DIVIDER As Integer = 8
        Public Const MI_FM_IDX_QUIT As Integer = 9

#End Region

#Region "Private"

        ''' <summary>
        ''' Current mode, read by FunctionCmd and by all three refresh methods. It stays Nothing
        ''' until the first Exe...Mode call, and a Nothing value matches none of their cases.
        ''' </summary>
        Protected m_FuncMode As String
        Protected m_FuncCd As String
        ''' <summary>
        ''' Read only when refreshing enquiry edit mode, where it enables Preview and Print. A
        ''' change through SetPrintEnabled shows only at the next RefreshBaseComponents.
        ''' </summary>
        Protected m_PrintEnabled As Boolean = False
        ''' <summary>
        ''' Set just before each DoPrintAction call, so an override can tell Preview (True) from
        ''' Print (False).
        ''' </summary>
        Protected m_IsPrintPreview As Boolean = False

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Parameterless constructor; it builds the designer controls after BaseForm's own
        ''' construction, so the menu and toolbar exist before Load runs.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Passes the session to BaseForm before building the controls; InitBaseEditLabels later
        ''' reads MELRANIXSession and tolerates it being Nothing.
        ''' </summary>
        Public Sub New(ByVal session As Common.MELRANIXSession)
            MyBase.New(session)
            InitializeComponent()
        End Sub

#End Region

#Region "Base Form Method"

        ''' <summary>
        ''' The order matters. Labels are set first, then SetAllNull lets a derived form clear its
        ''' fields, and only then is enquiry query mode entered, which refreshes the toolbar, menu
        ''' and status text. An exception is shown and logged, and the form stays open in whatever
        ''' state it had reached.
        ''' </summary>
        Private Sub BaseEditForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Try

                Me.InitBaseEditLabels()
                Me.SetAllNull()
                Me.ExeEnquiryQueryMode()

            Catch ex As Exception
                Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the machine name cut to at most 15 characters. For example, a 20-character name
        ''' yields its first 15 characters, and a 9-character name is returned unchanged.
        ''' </summary>
        Public Function GetLastModifyBy() As String
            GetLastModifyBy = System.Environment.MachineName
            If Not GetLastModifyBy Is Nothing Then
                If GetLastModifyBy.Length > 15 Then
                    GetLastModifyBy = GetLastModifyBy.Substring(0, 15)
                End If
            End If
        End Function

        ''' <summary>
        ''' Only stores the flag and does not refresh anything; call it before entering enquiry edit
        ''' mode, or refresh afterwards.
        ''' </summary>
        Public Sub SetPrintEnabled(ByVal isEnable As Boolean)
            Me.m_PrintEnabled = isEnable
        End Sub

#End Region

#Region "Private Method"

        ''' <summary>
        ''' Fills the menu texts and toolbar tooltips from m_CommonLabel resource keys, using the
        ''' index constants above. If the Func menu item has no children, GetMenuItemLevel1 returns
        ''' Nothing and setting Text throws, which the Load handler catches.
        ''' </summary>
        Private Sub InitBaseEditLabels()
            Dim strUserName As String = ""
            If Not Me.MELRANIXSession Is Nothing Then
                strUserName = MELRANIXSession.CompName
            End If

            'Level 0
            GetMenuItemLevel0(MI_PM_IDX_FUNC).Text = m_CommonLabel.GetString("LblMnuFunc")

            'Level 1
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_ADD).Text = m_CommonLabel.GetString("LblMnuAddNew")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_EDIT).Text = m_CommonLabel.GetString("LblMnuEdit")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_DELETE).Text = m_CommonLabel.GetString("LblMnuDelete")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_SAVE).Text = m_CommonLabel.GetString("LblMnuSave")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_PREVIEW).Text = m_CommonLabel.GetString("LblMnuPreview")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_PRINT).Text = m_CommonLabel.GetString("LblMnuPrint")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_CANCEL).Text = m_CommonLabel.GetString("LblMnuCancel")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_RETURN).Text = m_CommonLabel.GetString("LblMnuReturn")
            GetMenuItemLevel1(MI_PM_IDX_FUNC, MI_FM_IDX_QUIT).Text = m_CommonLabel.GetString("LblMnuQuit")

            'Toolbar
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_ADD).ToolTipText = m_CommonLabel.GetString("LblAddNew")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_EDIT).ToolTipText = m_CommonLabel.GetString("LblEdit")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_DELETE).ToolTipText = m_CommonLabel.GetString("LblDelete")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_SAVE).ToolTipText = m_CommonLabel.GetString("LblSave")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_PREVIEW).ToolTipText = m_CommonLabel.GetString("LblPreview")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_PRINT).ToolTipText = m_CommonLabel.GetString("LblPrint")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_CANCEL).ToolTipText = m_CommonLabel.GetString("LblCancel")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_RETURN).ToolTipText = m_CommonLabel.GetString("LblReturn")
            GetFuncToolBarButton(BaseEditForm.FTB_CMD_IDX_QUIT).ToolTipText = m_CommonLabel.GetString("LblQuit")
        End Sub

        ''' <summary>
        ''' Hook for clearing the screen's data. FunctionCmd calls it on load, after a delete, on
        ''' cancel or quit from add mode, and on Return, always before the next mode is entered.
        ''' </summary>
        Protected Overridable Sub SetAllNull()

        End Sub

#Region "Menubar"

        ''' <summary>
        ''' Looks up a top-level menu item by its position in ProgramMenu.MenuItems.
        ''' </summary>
        Public Function GetMenuItemLevel0(ByVal miLevel0Constant As Integer) As MenuItem
            Return Me.ProgramMenu.MenuItems.Item(miLevel0Constant)
        End Function

        ''' <summary>
        ''' Declared as a Function but assigns Enabled and returns nothing useful; callers use Call
        ''' and ignore the result.
        ''' </summary>
        Public Function SetMenuItemLevel0Enabled(ByVal miLevel0Constant As Integer, ByVal enabled As Boolean)
            Me.ProgramMenu.MenuItems.Item(miLevel0Constant).Enabled = enabled
        End Function

        ''' <summary>
        ''' Returns Nothing instead of indexing into an empty collection when the top-level item has
        ''' no sub-items.
        ''' </summary>
        Public Function GetMenuItemLevel1(ByVal miLevel0Constant As Integer, ByVal miLevel1Constant As Integer) As MenuItem
            If Me.ProgramMenu.MenuItems.Item(miLevel0Constant).IsParent Then
                Return Me.ProgramMenu.MenuItems.Item(miLevel0Constant).MenuItems.Item(miLevel1Constant)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Does nothing when the top-level item has no sub-items, so a missing submenu does not
        ''' raise an error here.
        ''' </summary>
        Public Function SetMenuItemLevel1Enabled(ByVal miLevel0Constant As Integer, ByVal miLevel1Constant As Integer, ByVal enabled As Boolean)
            If Me.ProgramMenu.MenuItems.Item(miLevel0Constant).IsParent Then
                Me.ProgramMenu.MenuItems.Item(miLevel0Constant).MenuItems.Item(miLevel1Constant).Enabled = enabled
            End If
        End Function

        ''' <summary>
        ''' Same as GetMenuItemLevel1 one level deeper: it returns Nothing if either ancestor has no
        ''' children.
        ''' </summary>
        Public Function GetMenuItemLevel2(ByVal miLevel0Constant As Integer, ByVal miLevel1Constant As Integer, ByVal miLevel2Constant As Integer) As MenuItem
            If Me.ProgramMenu.MenuItems.Item(miLevel0Constant).IsParent Then
                If Me.ProgramMenu.MenuItems.Item(miLevel0Constant).MenuItems.Item(miLevel1Constant).IsParent Then
                    Return Me.ProgramMenu.MenuItems.Item(miLevel0Constant).MenuItems.Item(miLevel1Constant).MenuItems.Item(miLevel2Constant)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Silently skips the change unless both the level-0 and the level-1 items are parents.
        ''' </summary>
        Public Function SetMenuItemLevel2Enabled(ByVal miLevel0Constant As Integer, ByVal miLevel1Constant As Integer, ByVal miLevel2Constant As Integer, ByVal enabled As Boolean)
            If Me.ProgramMenu.MenuItems.Item(miLevel0Constant).IsParent Then
                If Me.ProgramMenu.MenuItems.Item(miLevel0Constant).MenuItems.Item(miLevel1Constant).IsParent Then
                    Me.ProgramMenu.MenuItems.Item(miLevel0Constant).MenuItems.Item(miLevel1Constant).MenuItems.Item(miLevel2Constant).Enabled = enabled
                End If
            End If
        End Function

        ''' <summary>
        ''' Each menu handler reuses the toolbar command index, so a menu click and the matching
        ''' toolbar click follow the same path through FunctionCmd.
        ''' </summary>
        Private Sub MnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAdd.Click
            Call FunctionCmd(FTB_CMD_IDX_ADD)
        End Sub

        Private Sub MnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEdit.Click
            Call FunctionCmd(FTB_CMD_IDX_EDIT)
        End Sub

        Private Sub MnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDelete.Click
            Call FunctionCmd(FTB_CMD_IDX_DELETE)
        End Sub

        Private Sub MnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSave.Click
            Call FunctionCmd(FTB_CMD_IDX_SAVE)
        End Sub

        Private Sub MnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCancel.Click
            Call FunctionCmd(FTB_CMD_IDX_CANCEL)
        End Sub

        Private Sub MnuPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuPrint.Click
            Call FunctionCmd(FTB_CMD_IDX_PRINT)
        End Sub

        Private Sub MnuReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuReturn.Click
            Call FunctionCmd(FTB_CMD_IDX_RETURN)
        End Sub

        Private Sub MnuQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuQuit.Click
            Call FunctionCmd(FTB_CMD_IDX_QUIT)
        End Sub

        ''' <summary>
        ''' Sets which Func submenu items are usable in the current mode. Only add edit mode
        ''' explicitly re-enables the top-level Func menu; the other modes leave it as it was. An
        ''' unknown or Nothing mode leaves every item unchanged, and the divider at index 8 is never
        ''' touched.
        ''' </summary>
        Protected Sub RefreshMenuBar()
            Select Case Me.m_FuncMode

                Case PRG_ADD_EDIT_MODE
                    Call SetMenuItemLevel0Enabled(MI_PM_IDX_FUNC, True)

                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_ADD, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_EDIT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_DELETE, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_SAVE, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_CANCEL, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PREVIEW, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PRINT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_RETURN, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_QUIT, True)

                ' Nothing is loaded yet, so only Add and Quit are usable.
                Case PRG_ENQUIRY_QUERY_MODE
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_ADD, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_EDIT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_DELETE, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_SAVE, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_CANCEL, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PREVIEW, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PRINT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_RETURN, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_QUIT, True)

                ' A record is on screen: Edit, Delete and Return are usable, and Preview and Print
                ' follow m_PrintEnabled.
                Case PRG_ENQUIRY_EDIT_MODE
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_ADD, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_EDIT, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_DELETE, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_SAVE, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_CANCEL, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PREVIEW, m_PrintEnabled)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PRINT, m_PrintEnabled)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_RETURN, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_QUIT, True)

                ' Editing an existing record: only Save, Cancel, Return and Quit are usable.
                Case PRG_UPDATE_EDIT_MODE
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_ADD, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_EDIT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_DELETE, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_SAVE, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_CANCEL, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PREVIEW, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PRINT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_RETURN, True)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_QUIT, True)

                ' Only Quit stays usable while searching.
                Case PRG_ENQUIRY_SEARCH_MODE
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_ADD, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_EDIT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_DELETE, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_SAVE, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_CANCEL, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PREVIEW, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_PRINT, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_RETURN, False)
                    Call SetMenuItemLevel1Enabled(MI_PM_IDX_FUNC, MI_FM_IDX_QUIT, True)

                Case Else

            End Select
        End Sub

#End Region

#Region "FuncToolBar"

        ''' <summary>
        ''' Returns the toolbar button at that position in FuncToolBar.Buttons.
        ''' </summary>
        Public Function GetFuncToolBarButton(ByVal ftbConstant As Integer) As ToolBarButton
            Return FuncToolBar.Buttons.Item(ftbConstant)
        End Function

        Public Function SetFuncToolBarButtonEnabled(ByVal ftbConstant As Integer, ByVal enabled As Boolean)
            FuncToolBar.Buttons.Item(ftbConstant).Enabled = enabled
        End Function

        ''' <summary>
        ''' IndexOf gives the clicked button's position, which must match the FTB_CMD_IDX_ values. A
        ''' result of -1 matches no case in FunctionCmd, so nothing happens.
        ''' </summary>
        Private Sub FuncToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles FuncToolBar.ButtonClick
            Call FunctionCmd(Me.FuncToolBar.Buttons.IndexOf(e.Button))
        End Sub

#End Region

#Region "All Func Command"

        ''' <summary>
        ''' Central dispatcher for every toolbar and menu command. A hook that returns False leaves
        ''' m_FuncMode and the UI unchanged. Any exception is shown as an error with its stack
        ''' trace, and the mode stays whatever it was when the exception occurred.
        ''' </summary>
        Private Sub FunctionCmd(ByVal funcCmdIdx As Integer)
            Try
                Dim bolRtn As Boolean
                Dim bolRtn2 As Boolean
                Dim bolRtn3 As Boolean
                Dim strFuncMode As String

                Select Case funcCmdIdx
                    Case FTB_CMD_IDX_ADD
                        ' DoAddQueryAction acts as a gate: add edit mode is entered only if it
                        ' returns True.
                        bolRtn = DoAddQueryAction()
                        If bolRtn Then
                            Call ExeAddEditMode()
                        End If

                    Case FTB_CMD_IDX_EDIT
                        ' Same gate pattern as Add: DoUpdateQueryAction must return True before
                        ' update edit mode is entered.
                        bolRtn = DoUpdateQueryAction()
                        If bolRtn Then
                            Call ExeUpdateEditMode()
                        End If

                    Case FTB_CMD_IDX_DELETE
                        ' The delete runs only if the user answers Yes. After a successful
                        ' DoDeleteEditAction the fields are cleared and the form returns to
                        ' enquiry query mode.
                        bolRtn = MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(11), MessageBoxButtons.YesNo) = vbYes
                        If bolRtn Then
                            bolRtn2 = DoDeleteEditAction()
                            If bolRtn2 Then
                                Call SetAllNull()
                                ExeEnquiryQueryMode()
                            End If
                        End If

                    Case FTB_CMD_IDX_SAVE
                        ' Save acts only in add edit or update edit mode; in any other mode the
                        ' command does nothing.
                        strFuncMode = m_FuncMode
                        Select Case strFuncMode
                            Case PRG_ADD_EDIT_MODE
                                bolRtn = DoAddEditAction()
                                If bolRtn Then
                                    ' The result of DoEnquiryQueryAction is not checked on this
                                    ' path, so enquiry edit mode follows every save where
                                    ' DoAddEditAction returns True. The update path below checks
                                    ' it.
                                    DoEnquiryQueryAction()
                                    Call ExeEnquiryEditMode()
                                End If

                            Case PRG_UPDATE_EDIT_MODE
                                bolRtn = DoUpdateEditAction()
                                If bolRtn Then
                                    bolRtn2 = DoEnquiryQueryAction()
                                    If bolRtn2 Then
                                        Call ExeEnquiryEditMode()
                                    End If
                                End If
                        End Select

                    Case FTB_CMD_IDX_CANCEL
                        strFuncMode = m_FuncMode
                        Select Case strFuncMode
                            Case PRG_ADD_EDIT_MODE
                                ' SetAllNull runs before the cancel hook, so the fields are
                                ' cleared even when DoCancelAddEditModeAction returns False and
                                ' the mode stays add edit.
                                SetAllNull()
                                bolRtn2 = DoCancelAddEditModeAction()
                                If bolRtn2 Then
                                    Call ExeEnquiryQueryMode()
                                End If
                            Case PRG_UPDATE_EDIT_MODE
                                ' Cancelling an update reloads the record through
                                ' DoEnquiryQueryAction and shows it in enquiry edit mode, rather
                                ' than clearing the screen.
                                bolRtn = DoCancelUpdateEditModeAction()
                                If bolRtn Then
                                    bolRtn2 = DoEnquiryQueryAction()
                                    If bolRtn2 Then
                                        Call ExeEnquiryEditMode()
                                    End If
                                End If
                        End Select

                    Case FTB_CMD_IDX_PRINT
                        ' Print and Preview share DoPrintAction and differ only in
                        ' m_IsPrintPreview; its return value is ignored.
                        m_IsPrintPreview = False
                        DoPrintAction()

                    Case FTB_CMD_IDX_PREVIEW
                        m_IsPrintPreview = True
                        DoPrintAction()

                    Case FTB_CMD_IDX_RETURN
                        ' Return acts only from enquiry edit mode, where it clears and goes back
                        ' to query, and from update edit mode, where DoCancelUpdateEditModeAction
                        ' must succeed first. In any other mode it does nothing.
                        strFuncMode = m_FuncMode
                        Select Case strFuncMode
                            Case PRG_ENQUIRY_EDIT_MODE

                                SetAllNull()
                                Call ExeEnquiryQueryMode()

                            Case PRG_UPDATE_EDIT_MODE

                                bolRtn = DoCancelUpdateEditModeAction()
                                If bolRtn Then
                                    SetAllNull()
                                    Call ExeEnquiryQueryMode()
                                End If

                        End Select


                    Case FTB_CMD_IDX_QUIT
                        ' Quit asks for Yes/No confirmation first. On Yes, any add or update in
                        ' progress goes through its cancel hook before the form closes.
                        bolRtn3 = MessageHelper.ConfirmMsg(MessageHelper.GetMessageText(12), MessageBoxButtons.YesNo) = vbYes
                        If bolRtn3 Then
                            strFuncMode = m_FuncMode
                            Select Case strFuncMode
                                Case PRG_ADD_EDIT_MODE
                                    SetAllNull()
                                    bolRtn2 = DoCancelAddEditModeAction()
                                    If bolRtn2 Then
                                        Call ExeEnquiryQueryMode()
                                    End If
                                Case PRG_UPDATE_EDIT_MODE
                                    bolRtn = DoCancelUpdateEditModeAction()
                                    If bolRtn Then
                                        Call ExeEnquiryEditMode()
                                    End If
                            End Select
                            ' Close runs after the mode-specific cleanup whether or not the cancel
                            ' hook returned True.
                            Me.Close()
                        End If

                End Select

            Catch ex As Exception
                ' Errors are shown on screen with the message and stack trace rather than
                ' rethrown, so the form stays open.
                Common.Message.MessageHelper.ShowMsg(ScreenMessage.ScreenMessageType.Errors, ex.Message & ControlChars.NewLine & ex.StackTrace)
            Finally

            End Try


        End Sub

        ''' <summary>
        ''' Mirrors RefreshMenuBar for the toolbar buttons, with the same per-mode states; an
        ''' unknown mode leaves every button unchanged.
        ''' </summary>
        Protected Sub RefreshFuncToolBar()
            Select Case Me.m_FuncMode

                Case PRG_ADD_EDIT_MODE
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_ADD, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_EDIT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_DELETE, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_SAVE, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_CANCEL, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PREVIEW, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PRINT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_RETURN, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_QUIT, True)

                Case PRG_ENQUIRY_QUERY_MODE
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_ADD, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_EDIT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_DELETE, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_SAVE, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_CANCEL, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PREVIEW, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PRINT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_RETURN, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_QUIT, True)

                Case PRG_ENQUIRY_EDIT_MODE
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_ADD, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_EDIT, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_DELETE, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_SAVE, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_CANCEL, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PREVIEW, m_PrintEnabled)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PRINT, m_PrintEnabled)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_RETURN, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_QUIT, True)

                Case PRG_UPDATE_EDIT_MODE
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_ADD, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_EDIT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_DELETE, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_SAVE, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_CANCEL, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PREVIEW, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PRINT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_RETURN, True)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_QUIT, True)

                Case PRG_ENQUIRY_SEARCH_MODE
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_ADD, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_EDIT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_DELETE, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_SAVE, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_CANCEL, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PREVIEW, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_PRINT, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_RETURN, False)
                    Call SetFuncToolBarButtonEnabled(FTB_CMD_IDX_QUIT, True)

                Case Else

            End Select
        End Sub
#End Region

#Region "Action / Mode"

        ''' <summary>
        ''' With no Return statement, this Boolean function yields False unless overridden;
        ''' FunctionCmd does not use the result.
        ''' </summary>
        Protected Overridable Function DoPrintAction() As Boolean

        End Function

#Region "EnquiryQuery Mode"

        ''' <summary>
        ''' The mode must be stored before RefreshBaseComponents, which reads m_FuncMode. The hook
        ''' runs after the refresh, so an override can still change enabled states.
        ''' </summary>
        Protected Sub ExeEnquiryQueryMode()
            Me.m_FuncMode = PRG_ENQUIRY_QUERY_MODE
            RefreshBaseComponents()
            DoEnquiryQueryMode()
        End Sub

        ''' <summary>
        ''' Hook for loading or resetting the query screen; it runs after the toolbar, menu and
        ''' status bar are refreshed.
        ''' </summary>
        Protected Overridable Sub DoEnquiryQueryMode()
        End Sub

#End Region

#Region "AddEdit Mode"

        ''' <summary>
        ''' Same order as ExeEnquiryQueryMode: store the mode, refresh the UI, then call the hook.
        ''' </summary>
        Protected Overridable Sub ExeAddEditMode()

            Me.m_FuncMode = PRG_ADD_EDIT_MODE
            Call RefreshBaseComponents()

            ' Set the record to add-new mode and data will show on screen.
            Call DoAddEditMode()

        End Sub

        ''' <summary>
        ''' Hook for preparing a blank record on screen once add edit mode is active.
        ''' </summary>
        Protected Overridable Sub DoAddEditMode()

        End Sub

        ''' <summary>
        ''' Gate before add edit mode is entered; returning False keeps the current mode.
        ''' </summary>
        Protected Overridable Function DoAddQueryAction() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Performs the add on Save; True moves the form to enquiry edit mode.
        ''' </summary>
        Protected Overridable Function DoAddEditAction() As Boolean
            Return True
        End Function

#End Region

#Region "UpdateEdit Mode"
        ''' <summary>
        ''' Gate before update edit mode is entered; returning False keeps the form in enquiry edit
        ''' mode.
        ''' </summary>
        Protected Overridable Function DoUpdateQueryAction() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Performs the update on Save; True leads to a reload through DoEnquiryQueryAction.
        ''' </summary>
        Protected Overridable Function DoUpdateEditAction() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Called on Cancel or Quit from add edit mode, after SetAllNull has already run; True lets
        ''' the form return to query mode.
        ''' </summary>
        Protected Overridable Function DoCancelAddEditModeAction() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Called on Cancel, Return and Quit from update edit mode; False keeps the form in update
        ''' edit mode.
        ''' </summary>
        Protected Overridable Function DoCancelUpdateEditModeAction() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Stores the mode and refreshes the UI before DoUpdateEditMode fills the screen.
        ''' </summary>
        Protected Overridable Sub ExeUpdateEditMode()
            Me.m_FuncMode = PRG_UPDATE_EDIT_MODE
            Call RefreshBaseComponents()

            ' Find the records and show all data in the corresponding screen
            Call DoUpdateEditMode()

        End Sub

        Protected Overridable Sub DoUpdateEditMode()

        End Sub
#End Region

#Region "EnquiryEdit Mode"

        ''' <summary>
        ''' Reloads the current record. FunctionCmd calls it after a save and after cancelling an
        ''' update, before enquiry edit mode is entered.
        ''' </summary>
        Protected Overridable Function DoEnquiryQueryAction() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Entered after a save, after a cancelled update, and on Quit from update mode just before
        ''' the form closes.
        ''' </summary>
        Protected Overridable Sub ExeEnquiryEditMode()

            Me.m_FuncMode = PRG_ENQUIRY_EDIT_MODE
            Call RefreshBaseComponents()

            ' Show the record result and all data on screen.
            Call DoEnquiryEditMode()

        End Sub

        Protected Overridable Sub DoEnquiryEditMode()

        End Sub

#End Region

#Region "Delete / Print Mode"

        ''' <summary>
        ''' Runs only after the user confirms. True clears the fields and returns the form to
        ''' enquiry query mode.
        ''' </summary>
        Protected Overridable Function DoDeleteEditAction() As Boolean
            Return True
        End Function

        Protected Overridable Sub DoPrintMode()

        End Sub

#End Region

        ''' <summary>
        ''' No toolbar or menu command leads to search mode; it is entered only by calling this
        ''' method, after which only Quit is enabled.
        ''' </summary>
        Protected Overridable Sub ExeEnquirySearchMode()
            Me.m_FuncMode = PRG_ENQUIRY_SEARCH_MODE
            Call RefreshBaseComponents()
            DoEnquirySearchMode()
        End Sub

        Protected Overridable Sub DoEnquirySearchMode()

        End Sub

#End Region

        ''' <summary>
        ''' Brings the toolbar, menu and status panel in line with m_FuncMode; each of the three
        ''' reads the mode independently.
        ''' </summary>
        Protected Sub RefreshBaseComponents()
            RefreshFuncToolBar()
            RefreshMenuBar()
            RefreshStatusBar()
        End Sub

        ''' <summary>
        ''' Writes the mode's label into the first status panel. An unmatched mode leaves the
        ''' previous text in place.
        ''' </summary>
        Protected Sub RefreshStatusBar()
            Select Case Me.m_FuncMode
                Case PRG_ADD_EDIT_MODE
                    Me.StbStatus.Panels.Item(0).Text = m_CommonLabel.GetString("LblAddEditMode")
                Case PRG_ENQUIRY_QUERY_MODE
                    Me.StbStatus.Panels.Item(0).Text = m_CommonLabel.GetString("LblEnquiryQueryMode")
                Case PRG_ENQUIRY_EDIT_MODE
                    Me.StbStatus.Panels.Item(0).Text = m_CommonLabel.GetString("LblEnquiryEditMode")
                Case PRG_UPDATE_EDIT_MODE
                    Me.StbStatus.Panels.Item(0).Text = m_CommonLabel.GetString("LblUpdateEditMode")
                Case PRG_ENQUIRY_SEARCH_MODE
                    Me.StbStatus.Panels.Item(0).Text = m_CommonLabel.GetString("LblEnquirySearchMode")
            End Select
        End Sub
#End Region

    End Class
End Namespace
