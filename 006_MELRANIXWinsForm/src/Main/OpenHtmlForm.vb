' Lets the user pick an HTML file, or a Word document when Word is installed, and shows its markup
' in an HTML editor so the caller can take the result. The Load event drives it: OpenDialog stores
' the chosen path in filePath and hands it to OpenHtmlContent, which reads it with the encoding
' chosen in CbxCharSet, or to OpenDocHTMLContent, which has Word save it as HTML and then rewrites
' the image links. GetHtmlContent holds the markup once OK is pressed or a document is converted.
Imports Dalsadex.WinForms
Imports System.IO

Namespace Main
Public Class OpenHtmlForm
    Inherits MELRANIX.WinsForm.Base.BaseForm
    ''' <summary>
    ''' Empty means no file has been chosen; both loaders exit early on it.
    ''' </summary>
    Dim filePath As String = ""
    ''' <summary>
    ''' Set to the last subfolder of the conversion folder and written into the image links.
    ''' </summary>
    Dim imgPath As String = ""
    Dim bodyContent As String = ""
    ''' <summary>
    ''' Gives the form-specific labels; shared labels come from m_CommonLabel.
    ''' </summary>
    Private m_MainFormLabel As System.Resources.ResourceManager = New System.Resources.ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(OpenHtmlForm).Assembly)
    Private Declare Ansi Function MSPeelerMain Lib "msfilter.dll" (ByRef sHtmlFile As String, ByRef sCmdOptions As String) As Integer
    Public Sub New(ByVal session As MELRANIX.WinsForm.Common.MELRANIXSession)
        MyBase.New(session)
        Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Labels are set before OpenDialog so the form is labelled when the dialog appears; failures
    ''' are shown and logged rather than stopping the load.
    ''' </summary>
    Private Sub OpenHtmlForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadLabel()
            HtmlEditorControl.ToolbarVisible = False
            OpenDialog()
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub
    Private Sub LoadLabel()
        Me.Text = m_MainFormLabel.GetString("LblHtmlPreview")
        CmdOk.Text = m_CommonLabel.GetString("LblOk")
        CmdCancel.Text = m_CommonLabel.GetString("LblCancel")
        LblPreview.Text = m_CommonLabel.GetString("LblPreview")
        LblCharSet.Text = m_CommonLabel.GetString("LblCharSet")
        CbxCharSet.Text = m_MainFormLabel.GetString("LblChooseFollow")
    End Sub

    ''' <summary>
    ''' A path ending in .htm or .html is read as HTML with the encoding combo enabled; any other
    ''' path is sent to Word conversion with the combo disabled. Cancelling closes the form.
    ''' </summary>
    Private Sub OpenDialog()
        Dim myVMSAE As New Infrastructure.VerifyMSApplicationExist
        If myVMSAE.IsWordExist Then
            OpenFileDialog1.Filter = "Html files (*.html,*.htm)|*.html;*htm|Doc files (*.doc,*.docx)|*.doc;*docx"
        Else
            OpenFileDialog1.Filter = "Html files (*.html,*.htm)|*.html;*htm"
        End If
        Try
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                filePath = OpenFileDialog1.FileName


                ' index ends as 0 either way, so the first read uses the first encoding entry.
                Dim index As Integer
                If CbxCharSet.SelectedItem Is Nothing Then
                    index = 0
                End If
                If Microsoft.VisualBasic.Right(filePath, 4) = ".htm" Or _
                    Microsoft.VisualBasic.Right(filePath, 5) = ".html" Then
                    ' This raises SelectedIndexChanged when the index changes, and that handler
                    ' reads the file as well.
                    CbxCharSet.SelectedIndex = 0
                    CbxCharSet.Enabled = True
                    OpenHtmlContent(index)
                Else
                    CbxCharSet.Enabled = False
                    OpenDocHTMLContent(index)
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Cancelling closes the whole form, not just the folder dialog.
    ''' </summary>
    Private Sub OpenfolderDialog()
        FolderBrowserDialog1.ShowNewFolderButton = False
        FolderBrowserDialog1.Description = "Please select the folder which content the images"

        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                imgPath = FolderBrowserDialog1.SelectedPath
            Else
                Me.Close()
            End If
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The reader is closed after the Try, so it is closed whether or not reading fails.
    ''' </summary>
    Public Sub OpenHtmlContent(ByVal index As Integer)

        If String.Compare(filePath, "", True) = 0 Then Exit Sub
        Dim sr As StreamReader
        Try
            Dim myHEH As New HtmlEncodingHandler
            sr = New StreamReader(filePath, myHEH.Item(index))
            HtmlEditorControl.BodyHtml = sr.ReadToEnd()
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
        If sr IsNot Nothing Then sr.Close()
    End Sub
    Public Sub OpenDocHTMLContent(ByVal index As Integer)
        If String.Compare(filePath, "", True) = 0 Then Exit Sub
        Dim sr As StreamReader
        Dim myHEH As New HtmlEncodingHandler
        Dim myFSU As New Infrastructure.FileSystemUtility

        ' The folder name is DateString and TimeString without dashes and colons, fourteen digits
        ' to the second, so two conversions in the same second share a folder.
        Dim conversionFolder As String = String.Concat(myFSU.GetAppPath, "..\DocToHTML\", _
                                           Replace(Replace(DateString & TimeString, "-", ""), ":", ""))
        ' Created before the Try, so a failure here reaches OpenDialog's handler.
        System.IO.Directory.CreateDirectory(conversionFolder)

        Try
            Dim OldFile As String = filePath
            Dim NewFile As String = String.Concat(conversionFolder, "\File.html")
            Dim IgnorePassword As Object = False
            Dim IgnoreWordRev As Object = False
            Dim DocFileFormat As Object = 8
            Dim optional1 As Object = System.Reflection.Missing.Value
            Dim htmlpath As String = String.Concat(conversionFolder, "\File.html")
            Dim myWordApp As Object
            Dim thisDocument As Object
            Me.Cursor = Cursors.WaitCursor
            myWordApp = CreateObject("Word.Application")
            thisDocument = myWordApp.Documents.Open(filePath)
            thisDocument.SaveAs(htmlpath, DocFileFormat)
            thisDocument.Close()
            myWordApp.Quit()
            System.Threading.Thread.Sleep(3000)
            ' With several subfolders the last one returned wins; with none, imgPath keeps its
            ' earlier value.
            Dim subFolders() As String = System.IO.Directory.GetDirectories(conversionFolder)
            For Each subFolder As String In subFolders
                imgPath = subFolder
            Next

            sr = New StreamReader(NewFile, myHEH.Item(index))
            HtmlEditorControl.BodyHtml = sr.ReadToEnd()
            ' The image folder's name relative to the conversion folder, as it appears in the
            ' saved links.
            Dim searchstr As String = Replace(imgPath, String.Concat(conversionFolder, "\"), "")
            Dim imgText As String
            Dim IsExist As Integer
            Dim ImgNo As String
            ' Each pass takes the 12 characters starting 8 before the last ".png", reads
            ' characters 6 to 8 as a number and replaces every copy with a .jpg name one higher.
            ' Example: ".png" at position 120 gives Mid(body, 112, 12), say image001.png, so 1 + 1
            ' = 2 and it becomes image002.jpg. The loop ends when InStrRev finds no ".png" and
            ' returns 0.
            Do
                IsExist = InStrRev(HtmlEditorControl.BodyHtml, ".png")
                If IsExist >= 8 Then
                    imgText = Mid(HtmlEditorControl.BodyHtml, IsExist - 8, 12)
                    IsExist = CInt(Mid(imgText, 6, 3)) + 1
                End If
                If IsExist >= 100 Then
                    ImgNo = IsExist
                ElseIf IsExist >= 10 Then
                    ImgNo = "0" & IsExist
                Else
                    ImgNo = "00" & IsExist
                End If
                HtmlEditorControl.BodyHtml = Replace(HtmlEditorControl.BodyHtml, imgText, String.Concat("image" & ImgNo, ".jpg"))
            Loop While IsExist <> 0
            ' After these three replacements, the links no longer start with "./", Word's
            ' v:imagedata tags read as IMG, and the relative folder name is replaced by the full
            ' imgPath.
            HtmlEditorControl.BodyHtml = Replace(HtmlEditorControl.BodyHtml, "./", "")

            HtmlEditorControl.BodyHtml = Replace(HtmlEditorControl.BodyHtml, "v:imagedata", "IMG")

            HtmlEditorControl.BodyHtml = Replace(HtmlEditorControl.BodyHtml, searchstr, imgPath)

            ' The converted markup is kept as the result even before OK is pressed.
            GetHtmlContent = HtmlEditorControl.BodyHtml
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
        ' Reached on failure as well, so the cursor is always restored.
        Me.Cursor = Cursors.Default
        If sr IsNot Nothing Then sr.Close()
    End Sub
    Public Sub OpenXlsHTMLContent(ByVal index As Integer)

    End Sub

    ''' <summary>
    ''' Empty until OK is pressed or a document is converted.
    ''' </summary>
    Public Property GetHtmlContent() As String
        Get
            Return bodyContent
        End Get
        Set(ByVal value As String)
            bodyContent = value
        End Set
    End Property

    ''' <summary>
    ''' Finally closes the form even if copying the body fails.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Try
            Me.DialogResult = DialogResult.OK
            GetHtmlContent = HtmlEditorControl.BodyHtml
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        Finally
            Me.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Rereads the file with the chosen encoding; the combo is enabled only after an HTML pick.
    ''' </summary>
    Private Sub CbxCharSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbxCharSet.SelectedIndexChanged
        Try
            OpenHtmlContent(CbxCharSet.SelectedIndex)
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves GetHtmlContent unset, so the caller gets an empty string unless a conversion already
    ''' filled it.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            Common.Message.MessageHelper.ShowExceptionWithLog(ex, Me.Name, ex.Message)
        End Try
    End Sub


End Class
End Namespace
