Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Resources
Imports System.Text
Imports MELRANIX.App.MailServerConfig.Entity
Imports MELRANIX.App.MailServerConfig.Handler
Imports MELRANIX.WinsForm.Main
Imports Microsoft.ConsultingServices.HtmlEditor
Imports Xunit

''' <summary>
''' Composing the e-mail in the main window: merge fields, the opt-out link, loading a page or a
''' Word document into the body, attachments.
''' </summary>
Public Class ComposeTests
    Private Shared ReadOnly MessageText As New ResourceManager("MELRANIX.WinsForm.Message", GetType(MainForm).Assembly)

    ''' <summary>Opens the context menu over the control, as a right click there does.</summary>
    Private Shared Sub RightClick(ByVal menu As ContextMenu, ByVal control As Control)
        GetType(ContextMenu).GetField("src_control", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(menu, control)
        GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menu, {EventArgs.Empty})
    End Sub

    ''' <summary>A step: when the preview of OpenHtmlForm shows, picks the character set (unless Nothing) and presses OK.</summary>
    Private Shared Function AcceptPreview(ByVal charSet As String) As Func(Of Boolean)
        Return Dialog("OpenHtmlForm", Sub(preview)
                                          If charSet IsNot Nothing Then Part(Of ComboBox)(preview, "CbxCharSet").SelectedItem = charSet
                                          Part(Of Button)(preview, "CmdOk").PerformClick()
                                      End Sub)
    End Function

    ''' <summary>Sets the opt-out switch and address in the 'SMTP' row of the mail server settings; returns the old ones.</summary>
    Private Shared Function SetOptOut(ByVal enabled As String, ByVal address As String) As String()
        Dim handler As New MailServerConfigHandler(MainProgramTests.NewSession())
        Dim row As MailServerConfigRO = Nothing
        Assert.True(handler.GetSMTPServerConfig("SMTP", row))
        Dim old() As String = {row.FLD_SETTING_21, row.FLD_SETTING_13}
        row.FLD_SETTING_21 = enabled
        row.FLD_SETTING_13 = address
        row.Modify()
        handler.Save(row)
        handler.Remove()
        Return old
    End Function

    <Fact>
    Public Sub MergeFieldGoesIntoTheSubjectOnlyWhenMailMergeIsEnabled()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            Dim menu As ContextMenu = Part(Of ContextMenu)(main, "MailMergeContextMenu")
            Dim subject As TextBox = Part(Of TextBox)(main, "TxtSubject")
            Part(Of CheckBox)(main, "ChkEnableMailMerge").Checked = False
            RightClick(menu, subject)
            Assert.False(menu.MenuItems(0).Enabled)

            Part(Of CheckBox)(main, "ChkEnableMailMerge").Checked = True
            subject.Text = "News for "
            subject.SelectionStart = subject.Text.Length
            RightClick(menu, subject)
            Assert.True(menu.MenuItems(0).Enabled)
            ' The opt-out link is offered in the body only.
            Assert.Equal(1, menu.MenuItems.Count)
            menu.MenuItems(0).MenuItems(4).PerformClick()
            Assert.Equal("News for [@Name]", subject.Text)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub OptOutLinkGoesIntoTheBodyOnlyWhenOptOutIsEnabled()
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Dim old() As String = SetOptOut("0", "optout@example.com")
        Try
            Dim menu As ContextMenu = Part(Of ContextMenu)(main, "MailMergeContextMenu")
            Dim editor As HtmlEditorControl = Part(Of HtmlEditorControl)(main, "HtmlEditorControl")
            RightClick(menu, editor.Controls(0))
            Dim shown As String = Answering(DialogResult.OK, Sub() menu.MenuItems(1).PerformClick())
            Assert.Contains(MessageText.GetString("72", CultureInfo.GetCultureInfo("en-US")), shown)
            Assert.Equal("", editor.BodyHtml)

            SetOptOut("1", "optout@example.com")
            RightClick(menu, editor.Controls(0))
            Assert.Equal("", Answering(DialogResult.OK, Sub() menu.MenuItems(1).PerformClick()))
            Assert.Contains("<a href=""mailto:optout@example.com?subject=*** Please do not change this line *** Unsubscribe From Mailing List"">Unsubscribe</a>", editor.BodyHtml)
        Finally
            SetOptOut(old(0), old(1))
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub HtmlFileIsLoadedIntoTheBodyWithTheChosenCharacterSet()
        Dim page As String = Path.Combine(TestHost.Root, "page.html")
        File.WriteAllText(page, "<p>Grüße, 你好</p>", New UnicodeEncoding(False, False))
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            Driving(Sub() Part(Of Button)(main, "CmdLoadHTML").PerformClick(), ChooseFile(page), AcceptPreview("Unicode"))
            Assert.Equal("<p>Grüße, 你好</p>", Part(Of HtmlEditorControl)(main, "HtmlEditorControl").BodyHtml)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub WordDocumentIsLoadedIntoTheBodyAsHtml()
        Dim document As String = Path.Combine(TestHost.Root, "letter.docx")
        Using archive As ZipArchive = ZipFile.Open(document, ZipArchiveMode.Create)
            Using writer As New StreamWriter(archive.CreateEntry("word/document.xml").Open())
                writer.Write("<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body>" &
                             "<w:p><w:r><w:t>Dear reader,</w:t></w:r></w:p><w:p><w:r><w:t>Tom &amp; Jerry</w:t></w:r></w:p></w:body></w:document>")
            End Using
        End Using
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            Driving(Sub() Part(Of Button)(main, "CmdLoadHTML").PerformClick(), ChooseFile(document), AcceptPreview(Nothing))
            Dim editor As HtmlEditorControl = Part(Of HtmlEditorControl)(main, "HtmlEditorControl")
            Assert.Contains("<p>Dear reader,</p>" & vbCrLf & "<p>Tom &amp; Jerry</p>", editor.BodyHtml.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf))
            ' A plain-text e-mail keeps only the text, a line a paragraph.
            Part(Of RadioButton)(main, "RadPlain").PerformClick()
            Assert.Equal("Dear reader," & vbCrLf & "Tom &amp; Jerry", editor.BodyHtml.Trim())
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub

    <Fact>
    Public Sub AttachmentIsAddedThroughTheFileDialogAndRemovedWithDelete()
        Dim report As String = Path.Combine(TestHost.Root, "report.txt")
        File.WriteAllText(report, "figures")
        Dim main As MainForm = MainProgramTests.OpenMainWindow()
        Try
            Dim list As ListView = Part(Of ListView)(main, "LVAttachment")
            Driving(Sub() Part(Of Button)(main, "CmdOpen").PerformClick(), ChooseFile(report))
            Assert.Equal(1, list.Items.Count)
            Assert.Equal(report, list.Items(0).Tag)
            Assert.StartsWith("report.txt(", list.Items(0).Text)

            list.Items(0).Selected = True
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(list, {New KeyEventArgs(Keys.Delete)})
            Assert.Equal(0, list.Items.Count)
        Finally
            MainProgramTests.ExitProgram(main)
        End Try
    End Sub
End Class
