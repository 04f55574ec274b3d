Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports MELRANIX.App.BounceList.Entity
Imports MELRANIX.App.BounceList.Handler
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.OptOut.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Main
Imports Xunit

''' <summary>
''' Bounce management (toolbar 16) and the subscription sync (toolbar 6) from the main window, over
''' bounce, undetermined-bounce and opt-out rows written through the 004 handlers as the service
''' writes them.
''' </summary>
Public Class BounceOptOutTests
    Private Shared ReadOnly MessageText As New ResourceManager("MELRANIX.WinsForm.Message", GetType(MainForm).Assembly)

    Private Shared Function Msg(ByVal id As Integer) As String
        Return MessageText.GetString(id.ToString, CultureInfo.GetCultureInfo("en-US"))
    End Function

    Private Shared Function Unique(ByVal name As String) As String
        Return name & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>The toolbar's bounce management opens the bounce list; onForm works in it and the form is then closed.</summary>
    Private Shared Sub InBounceManagement(ByVal main As MainForm, ByVal onForm As Action(Of Form))
        Driving(Sub() MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_BOUNCE_MANAGEMENT),
                Dialog("BounceListUpdateForm", Sub(form)
                    Try
                        onForm(form)
                    Finally
                        Part(Of Button)(form, "CmdClose").PerformClick()
                    End Try
                End Sub))
    End Sub

    Private Shared Sub AddCampaign(ByVal id As String, ByVal ParamArray emails() As String)
        Dim handler As New CampaignHandler(MainProgramTests.NewSession())
        Dim campaign As New CampaignRO
        campaign.FLD_CAMPAIGN_ID = id
        campaign.FLD_CAMPAIGN_NAME = id
        campaign.FLD_CREATE_DTTM = Date.Now
        handler.Save(campaign)
        handler.CreateMailListTable(handler.GetMailListTableName(id))
        For Each email As String In emails
            Dim row As New CampaignDtlRO
            row.TableName = handler.GetTableName(id)
            row.FLD_EMAIL = email
            row.FLD_LIST_TYPE = "1"
            row.FLD_SUBSCRIBE = "1"
            row.FLD_STATUS = "1"
            row.FLD_DEAD_EMAIL = "0"
            handler.Save(row)
        Next
        handler.Remove()
    End Sub

    ''' <summary>Dead flag and status of the address in the campaign's mail list.</summary>
    Private Shared Function MailStatus(ByVal id As String, ByVal email As String) As String
        Dim row As CampaignDtlRO = CampaignTests.SavedRecipient(id, email)
        Return row.FLD_DEAD_EMAIL & "/" & row.FLD_STATUS
    End Function

    Private Shared Sub AddBounce(ByVal email As String, ByVal bounceType As String)
        Dim handler As New BounceListHandler(MainProgramTests.NewSession())
        Dim ro As New BounceListRO
        ro.FLD_EMAIL = email
        ro.FLD_BOUNCE_TYPE = bounceType
        ro.FLD_COUNT_HARD_BOUNCE = 1
        ro.FLD_COUNT_SOFT_BOUNCE = 0
        ro.FLD_EMAIL_SUBJECT = "Undelivered"
        ro.FLD_LAST_MODIFY_DTTM = Date.Now
        handler.Save(ro)
        handler.Remove()
    End Sub

    Private Shared Function BounceExists(ByVal email As String) As Boolean
        Dim handler As New BounceListHandler(MainProgramTests.NewSession())
        Dim ro As New BounceListRO
        ro.FLD_EMAIL = email
        BounceExists = handler.KeyExist(ro)
        handler.Remove()
    End Function

    ''' <summary>An undetermined bounce and its mail in Bounce_Undetermine\.</summary>
    Private Shared Function AddUndetermined(ByVal id As String) As String
        Dim handler As New BounceListHandler(MainProgramTests.NewSession())
        Dim ro As New BounceUndetermineListRO
        ro.FLD_EMAIL_ID = id
        ro.FLD_EMAIL_SENT_FROM = "mailer-daemon@example.com"
        ro.FLD_EMAIL_SUBJECT = "Returned mail"
        ro.Modify()
        handler.Save(ro)
        handler.Remove()
        Dim folder As String = Path.Combine(TestHost.Root, "Bounce_Undetermine")
        Directory.CreateDirectory(folder)
        Dim mail As String = Path.Combine(folder, id & ".eml")
        File.WriteAllText(mail, "Subject: Returned mail" & vbLf)
        Return mail
    End Function

    Private Shared Function RowOf(ByVal grid As DataGrid, ByVal column As String, ByVal value As String) As Integer
        Dim table As DataTable = grid.DataSource
        For i As Integer = 0 To table.Rows.Count - 1
            If CStr(table.Rows(i)(column)) = value Then Return i
        Next
        Return -1
    End Function

    Private Shared Sub AddRecipient(ByVal main As MainForm, ByVal email As String)
        Dim row As DataRow = main.dtEmail.NewRow()
        row(CampaignDtlImportRO.FN_EMAIL) = email
        row(CampaignDtlRO.FN_STATUS) = "1"
        row(CampaignDtlRO.FN_DEAD_EMAIL) = "0"
        main.dtEmail.Rows.Add(row)
    End Sub

    <Fact>
    Public Sub KeepMarksTheTickedAddressDeadInEveryCampaignAndInTheOpenGrid()
        Dim dead As String = Unique("dead") & "@example.com"
        Dim soft As String = Unique("soft") & "@example.com"
        Dim first As String = Unique("C"), second As String = Unique("C")
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            AddCampaign(first, dead, soft)
            AddCampaign(second, dead)
            AddBounce(dead, "0")
            AddBounce(soft, "1")
            AddRecipient(main, dead)
            AddRecipient(main, soft)
            Dim texts As String = Nothing
            InBounceManagement(main, Sub(form)
                                         Dim grid As DataGrid = Part(Of DataGrid)(form, "dgBounceList")
                                         For Each row As DataRow In CType(grid.DataSource, DataTable).Rows
                                             row("Action") = IIf(CStr(row(BounceListRO.FN_EMAIL)) = dead, "1", "0")
                                         Next
                                         Part(Of ComboBox)(form, "CbxAction").SelectedIndex = 0
                                         texts = Answering(DialogResult.Yes, Sub() Part(Of Button)(form, "CmdConfirm").PerformClick(), GetType(BounceListUpdateForm))
                                     End Sub)
            Assert.Contains(Msg(58), texts)
            Assert.Equal("1/3", MailStatus(first, dead))
            Assert.Equal("1/3", MailStatus(second, dead))
            Assert.Equal("0/1", MailStatus(first, soft))
            Assert.Equal("1", main.dtEmail.Rows(0)(CampaignDtlRO.FN_DEAD_EMAIL))
            Assert.Equal("3", main.dtEmail.Rows(0)(CampaignDtlRO.FN_STATUS))
            Assert.Equal("0", main.dtEmail.Rows(1)(CampaignDtlRO.FN_DEAD_EMAIL))
            Assert.Equal("1", Part(Of Label)(main, "LblTotalHardBounce").Text)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub ClearSelectedAndDeleteOfAnUndeterminedMailRemoveTheirRows()
        Dim gone As String = Unique("gone") & "@example.com"
        Dim kept As String = Unique("kept") & "@example.com"
        Dim id As String = Unique("U")
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            AddBounce(gone, "0")
            AddBounce(kept, "0")
            Dim mail As String = AddUndetermined(id)
            Dim cleared, saved As String
            InBounceManagement(main, Sub(form)
                                         Dim grid As DataGrid = Part(Of DataGrid)(form, "dgBounceList")
                                         For Each row As DataRow In CType(grid.DataSource, DataTable).Rows
                                             row("Action") = IIf(CStr(row(BounceListRO.FN_EMAIL)) = gone, "1", "0")
                                         Next
                                         Part(Of ComboBox)(form, "CbxAction").SelectedIndex = 2
                                         cleared = Answering(DialogResult.Yes, Sub() Part(Of Button)(form, "CmdConfirm").PerformClick(), GetType(BounceListUpdateForm))
                                         Assert.Equal(-1, RowOf(grid, BounceListRO.FN_EMAIL, gone))

                                         Dim undetermined As DataGrid = Part(Of DataGrid)(form, "dgUndetermine")
                                         undetermined.CurrentRowIndex = RowOf(undetermined, BounceUndetermineListRO.FN_EMAIL_ID, id)
                                         Part(Of Button)(form, "CmdDelete").PerformClick()
                                         Assert.Equal(-1, RowOf(undetermined, BounceUndetermineListRO.FN_EMAIL_ID, id))
                                         saved = Answering(DialogResult.Yes, Sub() Part(Of Button)(form, "CmdSave").PerformClick(), GetType(BounceListUpdateForm))
                                     End Sub)
            Assert.Contains(Msg(84), cleared)
            Assert.Contains(Msg(4), saved)
            Assert.False(BounceExists(gone))
            Assert.True(BounceExists(kept))
            Dim handler As New BounceListHandler(MainProgramTests.NewSession())
            Dim key As New BounceUndetermineListRO
            key.FLD_EMAIL_ID = id
            Assert.False(handler.UndetermineKeyExist(key))
            handler.Remove()
            Assert.False(File.Exists(mail))
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub ClickOnTheReadColumnOpensThatRowsMail()
        Dim id As String = Unique("U")
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            AddUndetermined(Unique("U"))
            AddUndetermined(id)
            Dim shown As String = Opened(Sub() InBounceManagement(main, Sub(form)
                                         Dim grid As DataGrid = Part(Of DataGrid)(form, "dgUndetermine")
                                         Dim cell As Drawing.Rectangle = grid.GetCellBounds(RowOf(grid, BounceUndetermineListRO.FN_EMAIL_ID, id), 5)
                                         Dim press As New MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2, 0)
                                         For Each name As String In New String() {"OnMouseDown", "OnMouseUp"}
                                             GetType(DataGrid).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, New Object() {press})
                                         Next
                                     End Sub))
            Assert.EndsWith("/bin/../Bounce_Undetermine/" & id & ".eml", shown)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub OptOutListOpensTheOptOutImport()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_OPTOUTEMAILLIST)
            Dim import As Form = OpenForm("ImportFileForm")
            Assert.True(Part(Of Boolean)(import, "m_isOptOut"))
            import.Close()
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub SyncUnsubscribesTheOptedOutRecipientsOfTheGrid()
        Dim optedOut As String = Unique("out") & "@example.com"
        Dim stays As String = Unique("stay") & "@example.com"
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            AddRecipient(main, optedOut)
            AddRecipient(main, stays)
            ' The service records the opt-out while the window is open.
            Dim handler As New OptOutHandler(MainProgramTests.NewSession())
            Dim ro As New OptOutRO
            ro.FLD_EMAIL = optedOut
            ro.FLD_OPT_OUT_TYPE = "0"
            ro.FLD_LAST_MODIFY_DTTM = Date.Now
            Dim list As New OptOutTO
            list.AddRecord(ro)
            handler.SaveDetail(list)
            handler.Remove()

            Assert.Equal("", Answering(DialogResult.OK, Sub() MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_SYN_MAIL_LIST_SUBSCRIPTION_STATUS)))
            Assert.Equal("0", main.dtEmail.Rows(0)(CampaignDtlRO.FN_SUBSCRIBE))
            Assert.Equal("1", main.dtEmail.Rows(1)(CampaignDtlRO.FN_SUBSCRIBE))
            Assert.Equal("1", Part(Of Label)(main, "LblTotalSubscribed").Text)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub
End Class
