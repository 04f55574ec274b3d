Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports MELRANIX.App.ADOConnection.Dao
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.Campaign.Handler
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.OptOut.Handler
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Main
Imports NPOI.HSSF.UserModel
Imports Xunit

''' <summary>
''' File, Import and Export from the main window: a mailing list or an opt-out list read from CSV,
''' text or Excel files, and the mailing list, its template, the opt-out list and its template
''' written to them.
''' </summary>
Public Class ImportExportTests
    Private Shared ReadOnly MainLabel As New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(MainForm).Assembly)
    Private Shared ReadOnly MessageText As New ResourceManager("MELRANIX.WinsForm.Message", GetType(MainForm).Assembly)

    Private Shared Function Label(ByVal key As String) As String
        Return MainLabel.GetString(key, CultureInfo.GetCultureInfo("en-US"))
    End Function

    ''' <summary>The main window (as MainProgramTests opens it) with the session given.</summary>
    Private Shared Function OpenMainWindow(Optional ByVal session As MELRANIXSession = Nothing) As MainForm
        Dim root As String = TestHost.Root
        ' The log of rejected rows is opened with the system's viewer for .csv files: here one
        ' that leaves a mark beside the file.
        Dim mailcap As String = Path.Combine(root, "mailcap")
        File.WriteAllText(mailcap, "text/csv; touch %s.opened" & vbLf)
        Environment.SetEnvironmentVariable("MAILCAPS", mailcap)
        Return MainProgramTests.OpenMainWindow(session)
    End Function

    ''' <summary>Clicks the menu item; returns the import or export window it opened.</summary>
    Private Shared Function OpenFrom(ByVal main As MainForm, ByVal menu As String) As Form
        Part(Of MenuItem)(main, menu).PerformClick()
        Dim opened As Form = If(OpenForm("ImportFileForm"), OpenForm("ExportFileForm"))
        Assert.NotNull(opened)
        Assert.False(main.Enabled)
        Return opened
    End Function

    ''' <summary>Presses the button; returns the texts of the message boxes it showed.</summary>
    Private Shared Function Press(ByVal form As Form, ByVal button As String) As String
        Return Answering(DialogResult.OK, Sub() Part(Of Button)(form, button).PerformClick())
    End Function

    ''' <summary>The summary line of an import: succeeded, failed and ignored rows.</summary>
    Private Shared Function Counts(ByVal success As Integer, ByVal fail As Integer, ByVal ignore As Integer) As String
        Return Label("LblImportSuccessCount") & " " & success & ", " & Label("LblImportFailCount") & " " & fail & ",  " & Label("LblImportIgnoreCount") & " " & ignore
    End Function

    ''' <summary>In the preview, chooses the file columns of the address and of the name.</summary>
    Private Shared Sub MapColumns(ByVal import As Form, ByVal email As String, ByVal userName As String)
        Dim cbxEmail As ComboBox = Part(Of ComboBox)(import, "CbxEmail")
        Dim cbxUserName As ComboBox = Part(Of ComboBox)(import, "CbxUserName")
        cbxEmail.SelectedIndex = cbxEmail.FindStringExact(email)
        cbxUserName.SelectedIndex = cbxUserName.FindStringExact(userName)
    End Sub

    Private Shared Sub WriteXls(ByVal path As String, ByVal sheet As String, ByVal ParamArray rows()() As String)
        Dim book As New HSSFWorkbook()
        Dim ws As NPOI.SS.UserModel.ISheet = book.CreateSheet(sheet)
        For i As Integer = 0 To rows.Length - 1
            Dim row As NPOI.SS.UserModel.IRow = ws.CreateRow(i)
            For j As Integer = 0 To rows(i).Length - 1
                row.CreateCell(j).SetCellValue(rows(i)(j))
            Next
        Next
        Using fs As FileStream = File.Create(path)
            book.Write(fs)
        End Using
    End Sub

    ''' <summary>The rows of an .xls work sheet as the program reads them, cells joined by commas.</summary>
    Private Shared Function ReadXls(ByVal path As String, ByVal sheet As String) As String()
        Dim dao As New ADOConnectionDao(False, True)
        dao.SetDataSource(path)
        dao.MakeConnection()
        Try
            Assert.Equal(sheet, CStr(dao.GetWorkSheetList()(0)))
            Return dao.GetExcelCSVDataTable(sheet).Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) Convert.ToString(v)).Where(Function(v) v <> ""))).ToArray()
        Finally
            dao.CloseConnection()
        End Try
    End Function

    Private Shared Function Emails(ByVal main As MainForm) As String
        Return String.Join(",", main.dtEmail.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(CampaignDtlImportRO.FN_EMAIL))))
    End Function

    <Fact>
    Public Sub CsvThenXlsAppendedIgnoringDuplicatesFillTheGrid()
        Dim csv As String = Path.Combine(TestHost.Root, "members.csv")
        File.WriteAllText(csv, "Email,Name,Company" & vbCrLf & "ann@example.com,Ann,Acme" & vbCrLf & "bob.example.com,Bob,Bolt" & vbCrLf & "cy@example.com,Cy,Cogs" & vbCrLf)
        Dim xls As String = Path.Combine(TestHost.Root, "more-members.xls")
        WriteXls(xls, "Members", {"Email", "Name", "Company"}, {"ANN@example.com", "Ann", "Acme"}, {"dee@example.com", "Dee", "Dyes"}, {"eve@", "Eve", "Elms"})
        Dim main As MainForm = OpenMainWindow()
        Try
            ' A CSV over the empty list: the malformed address is rejected and logged.
            Dim import As Form = OpenFrom(main, "MenuImportMail")
            Part(Of RadioButton)(import, "RadCSV").PerformClick()
            Part(Of TextBox)(import, "TxtFilePath").Text = csv
            Assert.Equal("", Press(import, "CmdPreview"))
            Assert.Equal(4, CType(Part(Of DataGrid)(import, "dgPreview").DataSource, DataTable).Rows.Count)
            MapColumns(import, "Email", "Name")
            Assert.Equal(Counts(2, 1, 0), Press(import, "CmdImportFileOK").Trim())
            WaitFor(Function() main.Enabled)
            Assert.True(import.IsDisposed, "import window left open")
            Assert.Equal("ann@example.com,cy@example.com", Emails(main))
            Assert.Equal("Company", Part(Of DataGrid)(main, "dgEmail").TableStyles(0).GridColumnStyles(5).HeaderText)
            Assert.Contains("'bob.example.com', Invalid Email Format", File.ReadAllText(Path.Combine(TestHost.Root, "Log", "ImportError.csv")))
            WaitFor(Function() File.Exists(Path.Combine(TestHost.Root, "Log", "ImportError.csv.opened")))
            Assert.True(File.Exists(Path.Combine(TestHost.Root, "Log", "ImportError.csv.opened")))

            ' An .xls appended, duplicates ignored; its work sheet is chosen once the file is.
            import = OpenFrom(main, "MenuImportMail")
            Driving(Sub() Part(Of Button)(import, "CmdOpen").PerformClick(), ChooseFile(xls))
            Dim sheets As ComboBox = Part(Of ComboBox)(import, "CbxXLSWrokSheet")
            Assert.Equal("Members", CStr(sheets.Items(0)))
            sheets.SelectedIndex = 0
            Part(Of RadioButton)(import, "RadAppend").PerformClick()
            Part(Of RadioButton)(import, "RadAppendIgnoreDup").PerformClick()
            Assert.Equal("", Press(import, "CmdPreview"))
            MapColumns(import, "Email", "Name")
            Assert.Equal(Counts(1, 1, 1), Press(import, "CmdImportFileOK").Trim())
            WaitFor(Function() main.Enabled)
            Assert.Equal("ann@example.com,cy@example.com,dee@example.com", Emails(main))
            Assert.Equal("Dyes", main.dtEmail.Rows(2)(CampaignDtlImportRO.FN_CUSTOM_1))
            Assert.Equal("3", Part(Of Label)(main, "LblTotRecipient").Text)
            ' (An earlier log is kept under a time-stamped name.)
            Dim log As String = String.Concat(Directory.GetFiles(Path.Combine(TestHost.Root, "Log"), "ImportError*.csv").Select(Function(f) File.ReadAllText(f)))
            Assert.Contains("'ANN@example.com', Duplicate Email Address", log)
            Assert.Contains("'eve@', Invalid Email Format", log)

            ' A CSV appended, duplicates replaced: the known address takes the file's values, the
            ' new one is added, and one with a "!" in its host name is rejected.
            File.WriteAllText(csv, "Email,Name,Company" & vbCrLf & "cy@example.com,Cyrus,Cogs" & vbCrLf & "fay@example.com,Fay,Fern" & vbCrLf & "gus@bad!host.com,Gus,Gems" & vbCrLf)
            import = OpenFrom(main, "MenuImportMail")
            Part(Of RadioButton)(import, "RadCSV").PerformClick()
            Part(Of TextBox)(import, "TxtFilePath").Text = csv
            Part(Of RadioButton)(import, "RadAppend").PerformClick()
            Part(Of RadioButton)(import, "RadAppendReplace").PerformClick()
            Assert.Equal("", Press(import, "CmdPreview"))
            MapColumns(import, "Email", "Name")
            Assert.Equal(Counts(2, 1, 0), Press(import, "CmdImportFileOK").Trim())
            WaitFor(Function() main.Enabled)
            Assert.Equal("ann@example.com,cy@example.com,dee@example.com,fay@example.com", Emails(main))
            Assert.Equal("Cyrus", main.dtEmail.Rows(1)(CampaignDtlImportRO.FN_USER_NAME))
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub
    ''' <summary>A campaign with its mail list, every address subscribed.</summary>
    Private Shared Sub AddCampaign(ByVal id As String, ByVal ParamArray emails() As String)
        Dim root As String = TestHost.Root
        Dim handler As New CampaignHandler(MainProgramTests.NewSession())
        Try
            handler.Save(New CampaignRO With {.FLD_CAMPAIGN_ID = id, .FLD_CAMPAIGN_NAME = id, .FLD_CREATE_DTTM = Date.Now})
            handler.CreateMailListTable(handler.GetMailListTableName(id))
            For Each email As String In emails
                handler.Save(New CampaignDtlRO With {.TableName = handler.GetMailListTableName(id), .FLD_EMAIL = email, .FLD_LIST_TYPE = "1", .FLD_SUBSCRIBE = "1", .FLD_STATUS = "1", .FLD_DEAD_EMAIL = "0"})
            Next
        Finally
            handler.Remove()
        End Try
    End Sub

    <Fact>
    Public Sub OptOutImportUnsubscribesTheAddressInEveryCampaign()
        Dim first As String = "O" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim second As String = "O" & Guid.NewGuid().ToString("N").Substring(0, 8)
        AddCampaign(first, "zed@example.com", "amy@example.com", "kim@example.com")
        AddCampaign(second, "zed@example.com")
        Dim csv As String = Path.Combine(TestHost.Root, "unsubscribe.csv")
        File.WriteAllText(csv, "Email" & vbCrLf & "zed@example.com" & vbCrLf & "no-at-sign" & vbCrLf & "ZED@example.com" & vbCrLf)
        Dim main As MainForm = OpenMainWindow()
        Try
            Dim import As Form = OpenFrom(main, "MenuImportOptOut")
            Assert.True(Part(Of CheckBox)(import, "ChkSynAllMailList").Checked)
            Part(Of RadioButton)(import, "RadCSV").PerformClick()
            Part(Of TextBox)(import, "TxtFilePath").Text = csv
            Assert.Equal(Counts(1, 1, 1), Press(import, "CmdOptOut").Trim())
            WaitFor(Function() main.Enabled)
            ' A text file whose address has a trailing space: it is stored and matched without it.
            Dim txt As String = Path.Combine(TestHost.Root, "unsubscribe.txt")
            File.WriteAllText(txt, "Email" & vbCrLf & "kim@example.com " & vbCrLf)
            import = OpenFrom(main, "MenuImportOptOut")
            Part(Of RadioButton)(import, "RadTAB").PerformClick()
            Part(Of TextBox)(import, "TxtFilePath").Text = txt
            Assert.Equal(Counts(1, 0, 0), Press(import, "CmdOptOut").Trim())
            WaitFor(Function() main.Enabled)
            Dim handler As New OptOutHandler(MainProgramTests.NewSession())
            Try
                Assert.True(handler.KeyExist(New OptOutRO With {.FLD_EMAIL = "zed@example.com"}))
                Assert.False(handler.KeyExist(New OptOutRO With {.FLD_EMAIL = "no-at-sign"}))
            Finally
                handler.Remove()
            End Try
            Assert.Equal("0", CampaignTests.SavedRecipient(first, "zed@example.com").FLD_SUBSCRIBE)
            Assert.Equal("0", CampaignTests.SavedRecipient(second, "zed@example.com").FLD_SUBSCRIBE)
            Assert.Equal("1", CampaignTests.SavedRecipient(first, "amy@example.com").FLD_SUBSCRIBE)
            Assert.Equal("0", CampaignTests.SavedRecipient(first, "kim@example.com").FLD_SUBSCRIBE)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    ''' <summary>Opens the export window from the menu, chooses the format and the file and presses Export.</summary>
    Private Shared Function Export(ByVal main As MainForm, ByVal menu As String, ByVal format As String, ByVal file As String, Optional ByVal delimiter As String = "", Optional ByVal answer As DialogResult = DialogResult.OK) As String
        Dim window As Form = OpenFrom(main, menu)
        Part(Of RadioButton)(window, format).PerformClick()
        Part(Of TextBox)(window, "TxtDelimiter").Text = delimiter
        Part(Of TextBox)(window, "TxtFilePath").Text = file
        Dim shown As String = Answering(answer, Sub() Part(Of Button)(window, "CmdExportFileOK").PerformClick())
        WaitFor(Function() main.Enabled)
        Assert.True(window.IsDisposed, "export window left open")
        Return shown
    End Function

    <Fact>
    Public Sub ExportsWriteTheListTheTemplateAndTheOptOutList()
        Dim root As String = TestHost.Root
        Dim opted As String = "olga" & Guid.NewGuid().ToString("N").Substring(0, 6) & "@example.com"
        Dim handler As New OptOutHandler(MainProgramTests.NewSession())
        Try
            Dim optOut As New OptOutTO
            optOut.AddRecord(New OptOutRO With {.FLD_EMAIL = opted, .FLD_OPT_OUT_TYPE = "1", .FLD_LAST_MODIFY_DTTM = Date.Now})
            handler.SaveDetail(optOut)
        Finally
            handler.Remove()
        End Try
        Dim done As String = MessageText.GetString("47", CultureInfo.GetCultureInfo("en-US"))
        Dim folder As String = Path.Combine(TestHost.Root, "exports")
        Directory.CreateDirectory(folder)
        Dim main As MainForm = OpenMainWindow()
        Try
            ' An empty list writes nothing, and a file of that name is kept even though the
            ' overwrite is confirmed.
            File.WriteAllText(Path.Combine(folder, "kept.csv"), "kept")
            Assert.Equal(MessageText.GetString("46", CultureInfo.GetCultureInfo("en-US")), Export(main, "MenuExportMail", "RadCSV", Path.Combine(folder, "kept.csv"), answer:=DialogResult.Yes).Trim())
            Assert.Equal("kept", File.ReadAllText(Path.Combine(folder, "kept.csv")))

            For Each email As String In {"pat@example.com", "quin@example.com"}
                Dim row As DataRow = main.dtEmail.NewRow()
                row(CampaignDtlImportRO.FN_EMAIL) = email
                row(CampaignDtlImportRO.FN_USER_NAME) = email.Split("@"c)(0)
                main.dtEmail.Rows.Add(row)
            Next

            Assert.Equal(done, Export(main, "MenuExportMail", "RadCSV", Path.Combine(folder, "list.csv")).Trim())
            Dim lines() As String = File.ReadAllLines(Path.Combine(folder, "list.csv"))
            Assert.Equal(3, lines.Length)
            Assert.Contains("""pat@example.com""", lines(1))
            Assert.StartsWith("""Y""", lines(1))

            Assert.Equal(done, Export(main, "MenuExportMail", "RadExcel", Path.Combine(folder, "list.xls")).Trim())
            Dim sheet() As String = ReadXls(Path.Combine(folder, "list.xls"), "_")
            Assert.Equal(3, sheet.Length)
            Assert.Contains("quin@example.com,quin", sheet(2))

            Assert.Equal(done, Export(main, "MenuExportMailTemp", "RadTAB", Path.Combine(folder, "template.txt")).Trim())
            lines = File.ReadAllLines(Path.Combine(folder, "template.txt"))
            Assert.Equal(1, lines.Length)
            Assert.Contains(vbTab, lines(0))

            Assert.Equal(done, Export(main, "MenuExportOptOut", "RadDelim", Path.Combine(folder, "optout.txt"), ";").Trim())
            Assert.Contains(opted, File.ReadAllLines(Path.Combine(folder, "optout.txt")))

            Assert.Equal(done, Export(main, "MenuExportOptOutTemp", "RadExcel", Path.Combine(folder, "optout-template.xls")).Trim())
            Assert.Equal(1, ReadXls(Path.Combine(folder, "optout-template.xls"), "_").Length)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub TrialCopyOffersImportButNoExport()
        Dim session As MELRANIXSession = MainProgramTests.NewSession()
        session.IsValidated = True
        session.IsTrailVersion = True
        Dim main As MainForm = OpenMainWindow(session)
        Try
            For Each menu As String In {"MenuExportMail", "MenuExportMailTemp", "MenuExportOptOut", "MenuExportOptOutTemp"}
                Assert.False(Part(Of MenuItem)(main, menu).Enabled, menu)
            Next
            For Each index As Integer In {Infrastructure.InfConstant.TB_CMD_IDX_EXPORT_MAIL_LIST, Infrastructure.InfConstant.TB_CMD_IDX_EXPORT_MAIL_LIST_TEMPLATE}
                MainProgramTests.ClickToolbar(main, index)
                Assert.Null(OpenForm("ExportFileForm"))
            Next
            Assert.True(main.Enabled)
            ' Import stays: the toolbar opens it, Cancel gives the main window back.
            MainProgramTests.ClickToolbar(main, Infrastructure.InfConstant.TB_CMD_IDX_IMPORT_MAIL_LIST)
            Dim import As Form = OpenForm("ImportFileForm")
            Assert.False(main.Enabled)
            Part(Of Button)(import, "CmdCancel").PerformClick()
            WaitFor(Function() main.Enabled)
            Assert.True(main.Enabled)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub
End Class
