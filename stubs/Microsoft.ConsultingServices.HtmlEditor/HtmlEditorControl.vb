' Stand-in for Microsoft.ConsultingServices.HtmlEditor.HtmlEditorControl (an MSHTML-based HTML editor control):
' a plain editor over the HTML source, a multiline TextBox inside a UserControl, with the members 006 calls.
' BodyHtml is the source text; SelectedHtml / SelectedText insert at the caret, replacing the selection
' (SelectedText as text, that is with &, < and > escaped); InnerText is the text without tags (a line per break or paragraph).
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace Microsoft.ConsultingServices.HtmlEditor

    Public Enum NavigateActionOption
        [Default] = 0
        NewWindow = 1
        SameWindow = 2
    End Enum

    Public Enum DisplayScrollBarOption
        Yes = 0
        No = 1
        Auto = 2
    End Enum

    Public Class HtmlEditorControl
        Inherits UserControl

        Private ReadOnly m_text As TextBox
        Private ReadOnly m_defaultMenu As ContextMenu
        Private m_contextMenu As ContextMenu
        Private m_toolbarVisible As Boolean = True
        Private m_toolbarDock As DockStyle = DockStyle.Top
        Private m_navigateAction As NavigateActionOption = NavigateActionOption.Default
        Private m_scrollBars As DisplayScrollBarOption = DisplayScrollBarOption.Auto
        Private m_langCode As String

        Public Sub New()
            m_text = New TextBox
            m_text.Multiline = True
            m_text.AcceptsReturn = True
            m_text.AcceptsTab = True
            m_text.WordWrap = True
            m_text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            m_text.Dock = DockStyle.Fill
            m_defaultMenu = m_text.ContextMenu
            Me.Controls.Add(m_text)
        End Sub

        Public Property BodyHtml() As String
            Get
                Return m_text.Text
            End Get
            Set(ByVal value As String)
                m_text.Text = If(value, "")
            End Set
        End Property

        Public Property InnerText() As String
            Get
                Return ToText(m_text.Text)
            End Get
            Set(ByVal value As String)
                BodyHtml = Escape(value)
            End Set
        End Property

        Public Property SelectedHtml() As String
            Get
                Return m_text.SelectedText
            End Get
            Set(ByVal value As String)
                Insert(If(value, ""))
            End Set
        End Property

        Public Property SelectedText() As String
            Get
                Return ToText(m_text.SelectedText)
            End Get
            Set(ByVal value As String)
                Insert(Escape(value))
            End Set
        End Property

        Public Property [ReadOnly]() As Boolean
            Get
                Return m_text.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_text.ReadOnly = value
            End Set
        End Property

        Public Property ToolbarVisible() As Boolean
            Get
                Return m_toolbarVisible
            End Get
            Set(ByVal value As Boolean)
                m_toolbarVisible = value
            End Set
        End Property

        Public Property ToolbarDock() As DockStyle
            Get
                Return m_toolbarDock
            End Get
            Set(ByVal value As DockStyle)
                m_toolbarDock = value
            End Set
        End Property

        Public Property NavigateAction() As NavigateActionOption
            Get
                Return m_navigateAction
            End Get
            Set(ByVal value As NavigateActionOption)
                m_navigateAction = value
            End Set
        End Property

        Public Property ScrollBars() As DisplayScrollBarOption
            Get
                Return m_scrollBars
            End Get
            Set(ByVal value As DisplayScrollBarOption)
                m_scrollBars = value
                Select Case value
                    Case DisplayScrollBarOption.Yes
                        m_text.ScrollBars = System.Windows.Forms.ScrollBars.Both
                    Case DisplayScrollBarOption.No
                        m_text.ScrollBars = System.Windows.Forms.ScrollBars.None
                    Case Else
                        m_text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
                End Select
            End Set
        End Property

        ''' <summary>The editor's context menu. The inner text box takes the control's name, so that a menu's
        ''' SourceControl.Name is this control's Name.</summary>
        Public Property contextMenuMain() As ContextMenu
            Get
                Return m_contextMenu
            End Get
            Set(ByVal value As ContextMenu)
                m_contextMenu = value
                m_text.Name = Me.Name
                m_text.ContextMenu = If(value, m_defaultMenu)
            End Set
        End Property

        ''' <summary>Language of the editor's own texts; the plain editor shows none.</summary>
        Public Sub ChangeLangCode(ByVal langCode As String)
            m_langCode = langCode
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            m_text.Focus()
        End Sub

        Private Sub Insert(ByVal html As String)
            Dim start As Integer = m_text.SelectionStart
            Dim source As String = m_text.Text
            m_text.Text = source.Substring(0, start) & html & source.Substring(start + m_text.SelectionLength)
            m_text.SelectionStart = start + html.Length
            m_text.SelectionLength = 0
        End Sub

        Private Shared Function Escape(ByVal text As String) As String
            Return If(text, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

        Private Shared Function ToText(ByVal html As String) As String
            ' The body's text (of a whole page, its body's): a line break and the end of a paragraph, division,
            ' list item or table row become one new line.
            Dim body As Match = Regex.Match(html, "<body[^>]*>(.*)</body>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim lines As String = Regex.Replace(If(body.Success, body.Groups(1).Value, html), "(<br\s*/?>|</(p|div|li|tr|h[1-6])\s*>)\r?\n?", vbCrLf, RegexOptions.IgnoreCase)
            Return System.Net.WebUtility.HtmlDecode(Regex.Replace(lines, "<[^>]*>", ""))
        End Function

    End Class

End Namespace
