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

    Private Shared Function NewSession() As MELRANIXSession
        Return New MELRANIXSession("en-US", "", "", "", Nothing, Nothing, Date.Now, True, 0, "", False, False, Nothing, Nothing)
    End Function

    Private Shared Function OpenMainWindow(Optional ByVal session As MELRANIXSession = Nothing) As MainForm
        Dim root As String = TestHost.Root
        ' The log of rejected rows is opened with the system's viewer for .csv files: here one
        ' that leaves a mark beside the file.
        Dim mailcap As String = Path.Combine(root, "mailcap")
        File.WriteAllText(mailcap, "text/csv; touch %s.opened" & vbLf)
        Environment.SetEnvironmentVariable("MAILCAPS", mailcap)
        Dim main As New MainForm(New DispatcherForm, If(session, NewSession()))
        Assert.Equal("", Answering(DialogResult.OK, Sub() main.Show()))
        Return main
    End Function

    Private Shared Sub ExitProgram(ByVal main As MainForm)
        Answering(DialogResult.Yes, Sub() Part(Of MenuItem)(main, "MenuExit").PerformClick())
        WaitFor(Function() main.IsDisposed)
    End Sub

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

    ''' <summary>Clicks the button while a timer types the path into the file dialog it opens.</summary>
    Private Shared Sub ChooseFile(ByVal button As Button, ByVal path As String)
        Dim chosen As Boolean = False
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialogForm As Form = OpenForm("DialogForm")
                                   If chosen OrElse dialogForm Is Nothing OrElse Not dialogForm.Visible Then Return
                                   chosen = True
                                   Dim dialog As Object = dialogForm.GetType().GetField("owner", flags).GetValue(dialogForm)
                                   CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = path
                                   CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
                               End Sub
        timer.Start()
        Try
            button.PerformClick()
        Finally
            timer.Dispose()
        End Try
        Assert.True(chosen, "no file dialog")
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
            Assert.Contains(Counts(2, 1, 0), Press(import, "CmdImportFileOK"))
            WaitFor(Function() main.Enabled)
            Assert.True(import.IsDisposed, "import window left open")
            Assert.Equal("ann@example.com,cy@example.com", Emails(main))
            Assert.Equal("Company", Part(Of DataGrid)(main, "dgEmail").TableStyles(0).GridColumnStyles(5).HeaderText)
            Assert.Contains("'bob.example.com', Invalid Email Format", File.ReadAllText(Path.Combine(TestHost.Root, "Log", "ImportError.csv")))
            WaitFor(Function() File.Exists(Path.Combine(TestHost.Root, "Log", "ImportError.csv.opened")))
            Assert.True(File.Exists(Path.Combine(TestHost.Root, "Log", "ImportError.csv.opened")))

            ' An .xls appended, duplicates ignored; its work sheet is chosen once the file is.
            import = OpenFrom(main, "MenuImportMail")
            ChooseFile(Part(Of Button)(import, "CmdOpen"), xls)
            Dim sheets As ComboBox = Part(Of ComboBox)(import, "CbxXLSWrokSheet")
            Assert.Equal("Members", CStr(sheets.Items(0)))
            sheets.SelectedIndex = 0
            Part(Of RadioButton)(import, "RadAppend").PerformClick()
            Part(Of RadioButton)(import, "RadAppendIgnoreDup").PerformClick()
            Assert.Equal("", Press(import, "CmdPreview"))
            MapColumns(import, "Email", "Name")
            Assert.Contains(Counts(1, 1, 1), Press(import, "CmdImportFileOK"))
            WaitFor(Function() main.Enabled)
            Assert.Equal("ann@example.com,cy@example.com,dee@example.com", Emails(main))
            Assert.Equal("Dyes", main.dtEmail.Rows(2)(CampaignDtlImportRO.FN_CUSTOM_1))
            Assert.Equal("3", Part(Of Label)(main, "LblTotRecipient").Text)
            ' (An earlier log is kept under a time-stamped name.)
            Dim log As String = String.Concat(Directory.GetFiles(Path.Combine(TestHost.Root, "Log"), "ImportError*.csv").Select(Function(f) File.ReadAllText(f)))
            Assert.Contains("'ANN@example.com', Duplicate Email Address", log)
            Assert.Contains("'eve@', Invalid Email Format", log)
        Finally
            ExitProgram(main)
        End Try
    End Sub
End Class
