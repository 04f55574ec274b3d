Imports System.IO
Imports Xunit
Imports MELRANIX.App.ADOConnection.Dao
Imports MELRANIX.App.Campaign.Entity
Imports MELRANIX.App.OptOut.Entity

''' <summary>Import and export files as 006's ImportFileForm and ExportFileForm read and write them.</summary>
Public Class FileLayoutTests
    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "melranix-files-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub CsvMailListIsReadHeaderFirst()
        Dim folder As String = NewFolder()
        File.WriteAllText(Path.Combine(folder, "list.csv"), "Email,Name,City" & vbCrLf & "ann@x.org,""Lee, Ann"",Paris" & vbCrLf & "bob@x.org,Bob," & vbCrLf)
        Dim dao As New ADOConnectionDao(True, True)
        dao.SetDataSource(folder)
        dao.MakeConnection()
        Dim iTO As New CampaignDtlImportTO
        Call New CampaignDtlImportXFLO().Read(dao.GetExcelCSVDataTable("list.csv"), iTO, True, 0)
        dao.CloseConnection()

        Assert.Equal(3, iTO.ActiveRecordCount)
        Assert.Equal("Email", iTO.ActiveRecord(0).FLD_EMAIL)
        Assert.Equal("Lee, Ann", iTO.ActiveRecord(1).FLD_USER_NAME)
        Assert.Equal("Paris", iTO.ActiveRecord(1).FLD_CUSTOM_1)
        Assert.Equal("bob@x.org", iTO.ActiveRecord(2).FLD_EMAIL)
    End Sub

    <Fact>
    Public Sub OptOutListWrittenAsXlsReadsBack()
        Dim file As String = Path.Combine(NewFolder(), "optout.xls")
        Dim outTO As New OptOutTO
        For Each email As String In New String() {"Email", "ann@x.org", "o'neil@x.org"}
            Dim ro As New OptOutRO
            ro.FLD_EMAIL = email
            outTO.AddRecord(ro)
        Next
        Call New OptOutXFLO().Write(file, outTO, False, "Opt-out list")

        Dim dao As New ADOConnectionDao(False, True)
        dao.SetDataSource(file)
        dao.MakeConnection()
        Dim sheets As ArrayList = dao.GetWorkSheetList()
        Dim inTO As New OptOutTO
        Call New OptOutXFLO().Read(dao.GetExcelCSVDataTable(CStr(sheets(0))), inTO, True, 0)
        dao.CloseConnection()

        Assert.Equal(New Object() {"Opt_out_list"}, sheets.ToArray())
        Assert.Equal(3, inTO.ActiveRecordCount)
        Assert.Equal("Email", inTO.ActiveRecord(0).FLD_EMAIL)
        Assert.Equal("o'neil@x.org", inTO.ActiveRecord(2).FLD_EMAIL)
    End Sub
End Class
