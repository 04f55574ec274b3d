' Declares the main form's menu items, timer, HTML editor and option controls as WithEvents
' fields, so that handlers in other parts of this partial class can attach to them with Handles
' clauses. The form also implements the search-list parent and callable-application interfaces.
Namespace Main
    Partial Public Class MainForm
        Inherits MELRANIX.WinsForm.Base.BaseForm
        Implements MELRANIX.WinsForm.Common.ISearchListParent, Infrastructure.Application.ICallableApplication

        Friend WithEvents MenuRemoveCampaign As System.Windows.Forms.MenuItem
        Friend WithEvents MenuResetSentToNotSent As System.Windows.Forms.MenuItem
        Friend WithEvents MenuResetIgnoreToNotSent As System.Windows.Forms.MenuItem
        ''' <summary>
        ''' A Windows Forms timer raises Tick on the UI thread, so its handler can touch these
        ''' controls directly without marshalling.
        ''' </summary>
        Friend WithEvents PopConnectionTimer As System.Windows.Forms.Timer
        Friend WithEvents HtmlEditorControl As Microsoft.ConsultingServices.HtmlEditor.HtmlEditorControl
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents RadIgnore As System.Windows.Forms.RadioButton
        Friend WithEvents RadDontSend As System.Windows.Forms.RadioButton
        Friend WithEvents LblInsertMailMerge As System.Windows.Forms.Label
    End Class
End Namespace
