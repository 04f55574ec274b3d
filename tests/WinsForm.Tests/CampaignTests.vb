Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Main
Imports Xunit

''' <summary>
''' Campaigns through the main window: new, save, load, save as, remove, the recipient grid and
''' the column rename, over the database made from PR-MMM.sql.
''' </summary>
Public Class CampaignTests
    Private Shared ReadOnly MessageText As New ResourceManager("MELRANIX.WinsForm.Message", GetType(MainForm).Assembly)

    Private Shared Function Msg(ByVal id As String) As String
        Return MessageText.GetString(id, CultureInfo.GetCultureInfo("en-US"))
    End Function

    ''' <summary>File, New: the header dialog is filled in and applied.</summary>
    Private Shared Sub NewCampaign(ByVal main As MainForm, ByVal name As String)
        Driving(Sub() Part(Of MenuItem)(main, "MenuNewCampaign").PerformClick(),
                Dialog("CampaignHeaderForm", Sub(header)
                    Part(Of TextBox)(header, "TxtCampaignName").Text = name
                    Part(Of TextBox)(header, "TxtSendFromName").Text = "Sales"
                    Part(Of TextBox)(header, "TxtSendFrom").Text = "sales@example.com"
                    Part(Of Button)(header, "CmdOK").PerformClick()
                End Sub))
    End Sub

    Private Shared Sub AddRecipient(ByVal main As MainForm, ByVal email As String, Optional ByVal status As String = "1")
        Dim row As DataRow = main.dtEmail.NewRow()
        row(CampaignDtlImportRO.FN_EMAIL) = email
        row(CampaignDtlImportRO.FN_USER_NAME) = email.Split("@"c)(0)
        row(CampaignDtlImportRO.FN_CUSTOM_1) = "ref-" & email.Split("@"c)(0)
        row(CampaignDtlRO.FN_STATUS) = status
        main.dtEmail.Rows.Add(row)
    End Sub

    Private Shared Function Emails(ByVal main As MainForm) As String
        Return String.Join(",", main.dtEmail.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(CampaignDtlImportRO.FN_EMAIL))))
    End Function

    Private Shared Function CampaignID(ByVal main As MainForm) As String
        Return Part(Of TextBox)(main, "TxtCampaignID").Text
    End Function

    <Fact>
    Public Sub NewCampaignSavedLoadsBackIntoAFreshWindow()
        Dim name As String = "Spring " & Guid.NewGuid().ToString("N")
        Dim attachment As String = Path.Combine(TestHost.Root, "price-list.txt")
        File.WriteAllText(attachment, "prices")
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            NewCampaign(main, name)
            AddRecipient(main, "ann@example.com")
            AddRecipient(main, "bob@example.com")
            AddRecipient(main, "cy@example.com")
            Part(Of TextBox)(main, "TxtSubject").Text = "Spring offers"
            Part(Of ListView)(main, "LVAttachment").Items.Add(New ListViewItem("price-list.txt(1KB)") With {.Tag = attachment})
            ' The toolbar's rename form renames the first custom field.
            Driving(Sub() MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_RENAME_FORM),
                    Dialog("ColumnRenameForm", Sub(rename)
                        rename.Controls.Find("TxtCustom1", True)(0).Text = "Reference"
                        Part(Of Button)(rename, "CmdOK").PerformClick()
                    End Sub))
            Assert.Contains(Msg("InfoSaveSuccess"), Answering(DialogResult.OK, Sub() MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_SAVE)))
            Assert.NotEqual("", CampaignID(main))
            Assert.Equal("3", Part(Of Label)(main, "LblTotRecipient").Text)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try

        Dim fresh As MainForm = MainProgramTests.OpenMainWindow()
        Try
            Driving(Sub() Part(Of MenuItem)(fresh, "MenuLoadCampaign").PerformClick(),
                    Dialog("CampaignSearchListForm", Sub(list)
                        Part(Of TextBox)(list, "TxtCampaignName").Text = name
                        Part(Of Button)(list, "CmdSearch").PerformClick()
                        Part(Of Button)(list, "CmdSelect").PerformClick()
                    End Sub))
            Assert.Equal("ann@example.com,bob@example.com,cy@example.com", Emails(fresh))
            Assert.Equal("ref-bob", fresh.dtEmail.Rows(1)(CampaignDtlImportRO.FN_CUSTOM_1))
            Assert.Equal("Reference", Part(Of Object)(fresh, "dgEmail").TableStyles(0).GridColumnStyles(5).HeaderText)
            Assert.Equal(attachment, Part(Of ListView)(fresh, "LVAttachment").Items(0).Tag)
            Assert.Equal("Spring offers", Part(Of TextBox)(fresh, "TxtSubject").Text)
            Assert.Equal("3", Part(Of Label)(fresh, "LblTotRecipient").Text)
            ' Campaign, Properties shows the loaded header.
            Dim shownName As String = Nothing
            Driving(Sub() Part(Of MenuItem)(fresh, "MenuProperty").PerformClick(),
                    Dialog("CampaignHeaderForm", Sub(header)
                        shownName = Part(Of TextBox)(header, "TxtCampaignName").Text
                        Part(Of Button)(header, "CmdClose").PerformClick()
                    End Sub))
            Assert.Equal(name, shownName)
        Finally
            MainProgramTests.ExitProgram(fresh)
        End Try
    End Sub

    ''' <summary>The saved row of the address in the campaign's mail list.</summary>
    Friend Shared Function SavedRecipient(ByVal id As String, ByVal email As String) As CampaignDtlRO
        Dim handler As New CampaignHandler(MainProgramTests.NewSession())
        ' The detail read takes the connection of a transaction.
        Dim tran As Infrastructure.Application.AppTransaction = handler.Transaction
        tran.BeginTrans()
        handler.Transaction = tran
        Try
            Return handler.FindDtlByField(New CampaignDtlRO With {.TableName = handler.GetMailListTableName(id), .FLD_EMAIL = email})(0)
        Finally
            tran.CommitTrans()
            handler.Remove()
        End Try
    End Function

    ''' <summary>Types the text into the grid's edit box, one key at a time.</summary>
    Private Shared Sub TypeKeys(ByVal grid As DataGrid, ByVal text As String)
        Dim box As Control = grid.Controls.Cast(Of Control).First(Function(c) c.Focused)
        Dim wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic)
        For Each c As Char In text
            wndProc.Invoke(box, New Object() {System.Windows.Forms.Message.Create(box.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)})
        Next
    End Sub

    <Fact>
    Public Sub NameTypedInANewRowIsSavedWhenSaveIsClickedWithoutLeavingTheCell()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            NewCampaign(main, "Typed")
            Dim grid As DataGrid = Part(Of DataGrid)(main, "dgEmail")
            grid.Focus()
            grid.CurrentCell = New DataGridCell(0, 3)
            TypeKeys(grid, "fay@example.com")
            grid.CurrentCell = New DataGridCell(0, 4)
            TypeKeys(grid, "Fay Moe")
            ' The toolbar saves while the name's cell is still being edited.
            Assert.Contains(Msg("InfoSaveSuccess"), Answering(DialogResult.OK, Sub() MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_SAVE)))
            Assert.Equal("Fay Moe", SavedRecipient(CampaignID(main), "fay@example.com").FLD_USER_NAME)
            ' A new row that nothing is typed into is not saved.
            grid.CurrentCell = New DataGridCell(1, 4)
            Answering(DialogResult.OK, Sub() MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_SAVE))
            Assert.Equal(1, main.dtEmail.Rows.Count)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub SaveAsMakesASecondCampaignAndRemoveDropsItsTable()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            NewCampaign(main, "Summer")
            AddRecipient(main, "dee@example.com")
            Answering(DialogResult.OK, Sub() Part(Of MenuItem)(main, "MenuSaveCampaign").PerformClick())
            Dim firstID As String = CampaignID(main)
            Assert.Contains(Msg("InfoSaveSuccess"), Answering(DialogResult.OK, Sub() Part(Of MenuItem)(main, "MenuSaveAs").PerformClick()))
            Dim secondID As String = CampaignID(main)
            Assert.NotEqual(firstID, secondID)

            Dim handler As New CampaignHandler(main.MELRANIXSession)
            Try
                Assert.True(handler.MailListTableExist("mail_list_" & secondID))
                Assert.Contains(Msg("112"), Answering(DialogResult.Yes, Sub() Part(Of MenuItem)(main, "MenuRemoveCampaign").PerformClick()))
                Assert.False(handler.MailListTableExist("mail_list_" & secondID))
                Assert.Null(handler.FindByPK(New CampaignRO With {.FLD_CAMPAIGN_ID = secondID}))
                Assert.NotNull(handler.FindByPK(New CampaignRO With {.FLD_CAMPAIGN_ID = firstID}))
                Assert.True(handler.MailListTableExist("mail_list_" & firstID))
            Finally
                handler.Remove()
            End Try
            ' The page is left empty.
            Assert.Equal("", CampaignID(main))
            Assert.Equal(0, main.dtEmail.Rows.Count)
            Assert.Equal("0", Part(Of Label)(main, "LblTotRecipient").Text)
            Assert.False(Part(Of MenuItem)(main, "MenuSaveAs").Enabled)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub SaveRefusesADuplicateOrMalformedEmail()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            NewCampaign(main, "Autumn")
            AddRecipient(main, "eve@example.com")
            AddRecipient(main, "EVE@example.com")
            Dim shown As String = Answering(DialogResult.OK, Sub() Part(Of MenuItem)(main, "MenuSaveCampaign").PerformClick())
            Assert.Contains(String.Format(Msg("68"), "eve@example.com"), shown)
            Assert.Equal("", CampaignID(main))

            main.dtEmail.Rows(1)(CampaignDtlImportRO.FN_EMAIL) = "fred.example.com"
            shown = Answering(DialogResult.OK, Sub() Part(Of MenuItem)(main, "MenuSaveCampaign").PerformClick())
            Assert.DoesNotContain(Msg("InfoSaveSuccess"), shown)
            Assert.Equal("", CampaignID(main))
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub LeavingAChangedEmailCellRefusesADuplicate()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            NewCampaign(main, "Winter")
            AddRecipient(main, "gil@example.com")
            AddRecipient(main, "hal@example.com")
            Dim grid As DataGrid = Part(Of DataGrid)(main, "dgEmail")
            grid.CurrentCell = New DataGridCell(1, 3)
            main.dtEmail.Rows(1)(CampaignDtlImportRO.FN_EMAIL) = "gil@example.com"
            Dim shown As String = Answering(DialogResult.OK, Sub() grid.CurrentCell = New DataGridCell(1, 4))
            Assert.Contains(String.Format(Msg("68"), "gil@example.com"), shown)
            WaitFor(Function() grid.CurrentCell.ColumnNumber = 3)
            Assert.Equal(3, grid.CurrentCell.ColumnNumber)

            main.dtEmail.Rows(1)(CampaignDtlImportRO.FN_EMAIL) = "ivy@example.com"
            Assert.Equal("", Answering(DialogResult.OK, Sub() grid.CurrentCell = New DataGridCell(1, 4)))
            Assert.Equal(4, grid.CurrentCell.ColumnNumber)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub ResetMenusSetTheChosenStatusesToNotSent()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            NewCampaign(main, "Reset")
            AddRecipient(main, "a@example.com", "0")
            AddRecipient(main, "b@example.com", "2")
            AddRecipient(main, "c@example.com", "3")
            Dim statuses As Func(Of String) = Function() String.Join(",", main.dtEmail.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(CampaignDtlRO.FN_STATUS))))
            Answering(DialogResult.Yes, Sub() Part(Of MenuItem)(main, "MenuResetErrorToNotSent").PerformClick())
            Assert.Equal("0,1,3", statuses())
            Answering(DialogResult.No, Sub() Part(Of MenuItem)(main, "MenuResetAllToNotSent").PerformClick())
            Assert.Equal("0,1,3", statuses())
            Answering(DialogResult.Yes, Sub() Part(Of MenuItem)(main, "MenuResetAllToNotSent").PerformClick())
            Assert.Equal("1,1,1", statuses())
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteRowRemovesTheCurrentRecipientAndTheTotalsFollow()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            NewCampaign(main, "Delete")
            AddRecipient(main, "j@example.com")
            AddRecipient(main, "k@example.com")
            AddRecipient(main, "l@example.com")
            main.dtEmail.Rows(2)(CampaignDtlRO.FN_DEAD_EMAIL) = "1"
            main.CalTotalCount()
            Assert.Equal("1", Part(Of Label)(main, "LblTotalHardBounce").Text)
            Part(Of DataGrid)(main, "dgEmail").CurrentCell = New DataGridCell(2, 4)
            Part(Of Button)(main, "CmdDeleteRow").PerformClick()
            Assert.Equal("j@example.com,k@example.com", Emails(main))
            Assert.Equal("2", Part(Of Label)(main, "LblTotRecipient").Text)
            Assert.Equal("2", Part(Of Label)(main, "LblTotalSubscribed").Text)
            Assert.Equal("0", Part(Of Label)(main, "LblTotalHardBounce").Text)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub
End Class
