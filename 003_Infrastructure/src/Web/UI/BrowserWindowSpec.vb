Imports System.Text

Namespace Web.UI
''' <summary>
''' Feature string for window.open.
''' </summary>
Public Class BrowserWindowSpec
    ''' <summary>
    ''' These two constants are the only values ToText returns, so every boolean feature is written
    ''' as one of these two words.
    ''' </summary>
    Public Const STR_YES As String = "yes"
    Public Const STR_NO As String = "no"

    ''' <summary>
    ''' Position and size are written as given, with no range check, so a Left of -5 appears as
    ''' "left=-5".
    ''' </summary>
    Public Top As Integer
    Public Left As Integer
    Public Width As Integer
    Public Height As Integer
    ''' <summary>
    ''' Each flag is appended as one name=yes/no pair after the four numbers, in the fixed order
    ''' ToJavaScript uses.
    ''' </summary>
    Public ChannelMode As Boolean
    Public Directories As Boolean
    Public FullScreen As Boolean
    Public Location As Boolean
    Public MenuBar As Boolean
    Public Resizable As Boolean
    Public ScrolBars As Boolean
    Public Status As Boolean
    Public TitleBar As Boolean
    Public ToolBar As Boolean

    ''' <summary>
    ''' Every flag is always written, false as "no". A new instance gives
    ''' "top=0,left=0,width=0,height=0,channelmode=no,..." through "toolbar=no".
    ''' </summary>
    Public Function ToJavaScript() As String
        Dim sb As StringBuilder

        sb = New StringBuilder()

        ' Only this first pair has no leading comma and each later pair starts with one, so the
        ' result never begins or ends with a comma.
        sb.Append("top=" & Top)
        sb.Append(",left=" & Left)
        sb.Append(",width=" & Width)
        sb.Append(",height=" & Height)
        sb.Append(",channelmode=" + ToText(ChannelMode))
        sb.Append(",directories=" + ToText(Directories))
        sb.Append(",fullscreen=" + ToText(FullScreen))
        sb.Append(",location=" + ToText(Location))
        sb.Append(",menubar=" + ToText(MenuBar))
        sb.Append(",resizable=" + ToText(Resizable))
        ' The ScrolBars field is written under the name "scrollbars".
        sb.Append(",scrollbars=" + ToText(ScrolBars))
        sb.Append(",status=" + ToText(Status))
        sb.Append(",titlebar=" + ToText(TitleBar))
        sb.Append(",toolbar=" + ToText(ToolBar))

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' This shared helper maps True to STR_YES and False to STR_NO for every flag that ToJavaScript
    ''' appends.
    ''' </summary>
    Private Shared Function ToText(ByVal b As Boolean) As String
        If b Then
            Return STR_YES
        Else
            Return STR_NO
        End If

    End Function

End Class
End Namespace
