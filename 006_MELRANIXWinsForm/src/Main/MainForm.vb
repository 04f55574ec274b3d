#Region " Imports "

Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports VB = Microsoft.VisualBasic
Imports MELRANIX.WinsForm.Common
Imports MELRANIX.WinsForm.Base
Imports Infrastructure.Data
Imports Infrastructure.UI
Imports System.Web.Mail
Imports Skybound.VisualStyles
Imports System.Threading.Thread

Imports System.Net.Sockets
Imports System.Web.HttpUtility

Imports Dalsadex.Option
Imports Infrastructure
Imports Dalsadex.WinForms
Imports MELRANIX.WinsForm.Utility
Imports MELRANIX.WinsForm.Main

#End Region

Namespace Main
Partial Public Class MainForm
	Inherits MELRANIX.WinsForm.Base.BaseForm
	Implements MELRANIX.WinsForm.Common.ISearchListParent, Infrastructure.Application.ICallableApplication

	''' <summary>
	''' Every field here is declared WithEvents, so methods with a Handles clause are attached when
	''' the field is assigned and detached when it is reassigned or set to Nothing. Renaming or
	''' removing a field breaks the Handles clauses that name it at compile time.
	''' </summary>
	Friend WithEvents MenuCampaign As System.Windows.Forms.MenuItem
	Friend WithEvents MenuBounceManagement As System.Windows.Forms.MenuItem
	Friend WithEvents MenuProperty As System.Windows.Forms.MenuItem
	Friend WithEvents MenuConfiguration As System.Windows.Forms.MenuItem
	Friend WithEvents MenuSMTPConfigure As System.Windows.Forms.MenuItem
	Friend WithEvents MenuOptOutSetting As System.Windows.Forms.MenuItem
	Friend WithEvents MenuContentMailMerge As System.Windows.Forms.MenuItem
	Friend WithEvents MenuSubjectMailMerge As System.Windows.Forms.MenuItem

	''' <summary>
	''' A ToolBarButton has no Click event of its own, so clicks on these buttons arrive through the
	''' owning ToolBar's ButtonClick event. That handler tells the buttons apart by comparing the
	''' event argument's Button property with these fields, so replacing one of these instances also
	''' changes which button that comparison matches.
	''' </summary>
	Friend WithEvents CmdBounceManagement As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdSep3 As System.Windows.Forms.ToolBarButton
	Friend WithEvents GroupMain As System.Windows.Forms.GroupBox
	Friend WithEvents GrpEmail As System.Windows.Forms.GroupBox
	Friend WithEvents MenuLicenseInfo As System.Windows.Forms.MenuItem

	Friend WithEvents MenuHelpPage As System.Windows.Forms.MenuItem
	Friend WithEvents MenuPOP3Management As System.Windows.Forms.MenuItem

	Friend WithEvents CmdSep4 As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdSynMailListSubscriptionStatus As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdResize As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdOptOutEmailList As System.Windows.Forms.ToolBarButton
	Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuOptOutManagement As System.Windows.Forms.MenuItem
	Friend WithEvents StatusMainForm As System.Windows.Forms.StatusBar
	Friend WithEvents CmdOpenCampaign As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdConfiguration As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdSep5 As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdSep6 As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdSep7 As System.Windows.Forms.ToolBarButton
	Friend WithEvents CmdSep8 As System.Windows.Forms.ToolBarButton
	Friend WithEvents XPVisualStyleProvider As Skybound.VisualStyles.VisualStyleProvider
	''' <summary>
	''' Global is needed because this field is also named MenuExtender. Inside the class a bare
	''' MenuExtender.MenuExtender would resolve to the field rather than the root namespace, so the
	''' type would not compile without the prefix.
	''' </summary>
	Friend WithEvents MenuExtender As Global.MenuExtender.MenuExtender
	''' <summary>
	''' The tray icon stays visible until Visible is set to False or the component is disposed. If
	''' the process ends without either, the icon can linger in the notification area until the
	''' pointer passes over it.
	''' </summary>
	Friend WithEvents ntfSystemInfo As System.Windows.Forms.NotifyIcon
	Friend WithEvents MenuTrayShow As System.Windows.Forms.MenuItem
	Friend WithEvents MenuTrayNew As System.Windows.Forms.MenuItem
	Friend WithEvents MenuTrayLoadCampaign As System.Windows.Forms.MenuItem
	Friend WithEvents MenuTrayMailConfig As System.Windows.Forms.MenuItem
	''' <summary>
	''' A ContextMenu appears on right-click of a control or NotifyIcon only after it is assigned to
	''' that object's ContextMenu property. Items added to it do nothing until then.
	''' </summary>
	Friend WithEvents TrayContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuTrayExit As System.Windows.Forms.MenuItem
	''' <summary>
	''' Controls pick images from an ImageList by index or key. Inserting, removing or reordering
	''' images therefore shifts the picture shown by every button or item that refers to one by
	''' index.
	''' </summary>
	Friend WithEvents MenuImageList As System.Windows.Forms.ImageList
	Friend WithEvents TbrImageList As System.Windows.Forms.ImageList
	''' <summary>
	''' A MainMenu is displayed only when it is assigned to the form's Menu property. Each MenuItem
	''' takes effect only as a child of this menu or of another menu.
	''' </summary>
	Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
	''' <summary>
	''' StatusBarPanel objects render only while the owning StatusBar has ShowPanels set to True.
	''' Otherwise the bar shows just its own Text, and text set on these panels is not visible.
	''' </summary>
	Friend WithEvents StatusPanel1 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents StatusPanel2 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents CmdRename As System.Windows.Forms.ToolBarButton
	Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuRename As System.Windows.Forms.MenuItem
	Friend WithEvents StatusPanel3 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents LblTotRecipient As System.Windows.Forms.Label
	Friend WithEvents LblTotalRecipientMsg As System.Windows.Forms.Label
	Friend WithEvents LVAttachment As System.Windows.Forms.ListView
	Friend WithEvents CmdOpen As System.Windows.Forms.Button
	Friend WithEvents LblAttachment As System.Windows.Forms.Label
	''' <summary>
	''' A path should be read from FileName only when ShowDialog returns DialogResult.OK. Cancelling
	''' the dialog returns DialogResult.Cancel instead.
	''' </summary>
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents MenuResetErrorToNotSent As System.Windows.Forms.MenuItem
	Friend WithEvents MenuResetAllToNotSent As System.Windows.Forms.MenuItem
	Friend WithEvents LblTotalSubscribedMsg As System.Windows.Forms.Label
	Friend WithEvents LblTotalSubscribed As System.Windows.Forms.Label
	Friend WithEvents LblTotalHardBounceMsg As System.Windows.Forms.Label
	Friend WithEvents LblTotalHardBounce As System.Windows.Forms.Label

End Class
End Namespace
