' Declares the state and designer controls of a Windows Forms dialog, derived from BaseForm, for
' importing records from a file. Its controls cover the file path, the file format (CSV, tab,
' custom delimiter, or Excel with a worksheet picker), the character set, the user-name and email
' column choices, a preview grid, and append or overwrite options. Fields hold the chosen path and
' file name, the separator and text qualifier, the encoding, and counters for failed, successful
' and ignored records. Both constructors enable Skybound visual styles before InitializeComponent
' runs.
Option Strict Off
Option Explicit On 

Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Collections
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.Resources

Imports MELRANIX.Winsto.List
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Campaign
Imports MELRANIX.WinsForm.Template
Imports MELRANIX.WinsForm.Group
Imports MELRANIX.WinsForm.Unsubscribe
Imports MELRANIX.WinsForm.CustomerData
Imports MELRANIX.WinsForm.Base
Imports MELRANIX.WinsForm.ContentLibrary
Imports MELRANIX.WinsForm.StatusBars
Imports MELRANIX.WinsForm.Users

Imports MELRANIX.App.Campaigns.Entity
Imports MELRANIX.App.Common
Imports MELRANIX.App.Groups.Entity
Imports MELRANIX.App.CustomerData.Entity
Imports MELRANIX.App.OptOut.Entity
Imports MELRANIX.App.ContentLibrary.Entity
Imports MELRANIX.App.CustomReports.Entity
Imports Infrastructure.Web
Imports Infrastructure.Security

Imports MELRANIX.Win.StatusBars

Imports System.Text

Imports MenuExtender

Namespace Main
	Partial Public Class ImportFileForm
        Inherits MELRANIX.WinsForm.Base.BaseForm

#Region "Common Properites"
        Public m_objForm As MainForm
        Public m_isOptOut As Boolean = False

        ''' <summary>
        ''' Each extension constant includes its leading dot, as in ".csv" rather than "csv".
        ''' </summary>
        Private Const csvExten As String = ".csv"
        Private Const txtExten As String = ".txt"
        Private Const xlsExten As String = ".xls"

		''' <summary>
		''' The list is created with the instance, so it is never Nothing when a method first reads
		''' it.
		''' </summary>
		Private m_nullRecordList As New ArrayList
		''' <summary>
		''' The separator defaults to a comma, and Chr(34) is the double-quote character used as the
		''' text qualifier.
		''' </summary>
		Private m_column_Separater As Char = ","
		Private m_TextIdentifier As Char = Chr(34)

        ''' <summary>
        ''' The ResourceManager looks up the base name "MELRANIX.WinsForm.MainLabel" in the assembly
        ''' that contains ImportFileForm. If that embedded resource is renamed, lookups throw
        ''' MissingManifestResourceException.
        ''' </summary>
        Private m_MainFormLabel As ResourceManager = New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(ImportFileForm).Assembly)

        ''' <summary>
        ''' Field initializers run before the constructor body, so each form instance owns one
        ''' progress window before InitializeComponent runs.
        ''' </summary>
        Private m_progress As ProgressWindow = New MELRANIX.WinsForm.Common.ProgressWindow()

        Public m_OptOutListTO As OptOutTO

        Private m_importing As Long = 0
        Private m_csvPath As String = ""

        Private m_csvFileName As String = ""

        ''' <summary>
        ''' It has no initializer, so it stays Nothing until something assigns it.
        ''' </summary>
        Private charSet As System.Text.Encoding
        Public m_campaignName As String = ""

        ''' <summary>
        ''' The counters are Long and start at zero for each new form instance.
        ''' </summary>
        Private m_failCount As Long = 0
        Private m_successCount As Long = 0
        Private m_ignoreCount As Long = 0

        ''' <summary>
        ''' It stays Nothing until assigned, so code that reads it must allow for that.
        ''' </summary>
        Private m_failEmail As String

        Public m_isWhichTmpl As String = ""
#End Region

        ''' <summary>
        ''' Unlike the Long counters above, this total is an Integer, so it cannot exceed
        ''' Int32.MaxValue.
        ''' </summary>
        Private m_totalRecordCount As Integer = 0

        ''' <summary>
        ''' This constructor passes no session, so the BaseForm parameterless constructor runs
        ''' implicitly.
        ''' </summary>
        Sub New()
            Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
            InitializeComponent()
        End Sub
        ''' <summary>
        ''' The session reaches BaseForm first, before visual styles are enabled and the controls
        ''' are built.
        ''' </summary>
        Public Sub New(ByVal session As Common.MELRANIXSession)
            MyBase.New(session)
            Skybound.VisualStyles.VisualStyleProvider.EnableVisualStyles()
            InitializeComponent()
        End Sub
        'Overrides Dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' disposing is True only on an explicit Dispose call, so the container is never
            ' touched during finalization.
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            ' Base disposal runs in every case, whatever the value of disposing.
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Declaring the controls WithEvents lets handlers bind to them with Handles clauses.
        ''' </summary>
        Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
        Friend WithEvents CmdImportFileExit As System.Windows.Forms.Button
        Friend WithEvents CmdImportFileOK As System.Windows.Forms.Button
        Friend WithEvents CbxUserName As System.Windows.Forms.ComboBox
        Friend WithEvents CbxEmail As System.Windows.Forms.ComboBox
        Friend WithEvents dgPreview As System.Windows.Forms.DataGrid
        Friend WithEvents LblUserName As System.Windows.Forms.Label
        Friend WithEvents LblEmail As System.Windows.Forms.Label
        Friend WithEvents ChkSynAllMailList As System.Windows.Forms.CheckBox
        Friend WithEvents LblCharSet As System.Windows.Forms.Label
        Friend WithEvents CbxCharSet As System.Windows.Forms.ComboBox
        Friend WithEvents CmdBack As System.Windows.Forms.Button
        Friend WithEvents GrpPreview As System.Windows.Forms.GroupBox
        Friend WithEvents GrpImport As System.Windows.Forms.GroupBox
        Friend WithEvents CmdOptOut As System.Windows.Forms.Button
        Friend WithEvents CmdCancel As System.Windows.Forms.Button
        Friend WithEvents RadTAB As System.Windows.Forms.RadioButton
        Friend WithEvents RadExcel As System.Windows.Forms.RadioButton
        Friend WithEvents RadDelim As System.Windows.Forms.RadioButton
        Friend WithEvents LblFileFormat As System.Windows.Forms.Label
        Friend WithEvents LblPath As System.Windows.Forms.Label
        Friend WithEvents RadCSV As System.Windows.Forms.RadioButton
        Friend WithEvents CmdOpen As System.Windows.Forms.Button
        Friend WithEvents TxtFilePath As System.Windows.Forms.TextBox
        Friend WithEvents TxtDelimiter As System.Windows.Forms.TextBox
        Friend WithEvents CmdPreview As System.Windows.Forms.Button
        Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
        Friend WithEvents CbxXLSWrokSheet As System.Windows.Forms.ComboBox
        Friend WithEvents LblExcelWorkSheet As System.Windows.Forms.Label
        Friend WithEvents GrpAppend As System.Windows.Forms.GroupBox
        Friend WithEvents RadOverwrite As System.Windows.Forms.RadioButton
        Friend WithEvents RadAppend As System.Windows.Forms.RadioButton
        Friend WithEvents RadAppendAllowDup As System.Windows.Forms.RadioButton
        Friend WithEvents RadAppendIgnoreDup As System.Windows.Forms.RadioButton
        Friend WithEvents RadAppendReplace As System.Windows.Forms.RadioButton
        Friend WithEvents GrpOption As System.Windows.Forms.GroupBox
    End Class
End Namespace
