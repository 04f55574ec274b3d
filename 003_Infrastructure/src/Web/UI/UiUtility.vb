' Shared web UI helpers, none of which keep any state of their own. The text helpers turn CRLF
' sequences into HTML breaks or paragraphs, or into the literal two-character "\n" escape used
' inside JavaScript strings; each returns Nothing for a Nothing input. The conversion overloads
' switch a WebControls or HtmlControls element between editable and locked. The remaining helpers
' apply a DataGrid theme, cut URI paths down to directories, and select a DropDownList item by
' value. SetHtmlParagraph is the only helper that calls another, using XlatHAlignment for its
' align attribute.
Namespace Web.UI
    ''' <summary>
    ''' NotSet is zero and makes SetHtmlParagraph emit no align attribute; Left, Center and Right
    ''' follow as 1, 2 and 3.
    ''' </summary>
    Public Enum HAlignment
        NotSet = 0
        Left
        Center
        Right
    End Enum

    Public Class UiUtility
        ''' <summary>
        ''' VB does not escape backslashes, so this is a backslash followed by n. A JavaScript
        ''' string literal reads it as a newline, for example in window.alert.
        ''' </summary>
        Public Const SYMB_JS_LINEBREAK As String = "\n"
        Public Const SYMB_JS_PARAGRAPH As String = "\n\n"

#Region " Text Conversion "

        ' Please report if other combinations of han-dbs spec 
        ' are devised
        ' (eg, no way to represent a single carriage return in
        ' Fortran or Visual Basic char sequences)
        Protected Shared Function XlatHAlignment(ByVal a As HAlignment) As String
            ' NotSet, or any value outside the three named members, maps to Nothing.
            ' SetHtmlParagraph only calls this when align is not NotSet.
            Select Case a
                Case HAlignment.Left
                    Return "left"
                Case HAlignment.Center
                    Return "center"
                Case HAlignment.Right
                    Return "right"
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Sets CRLF to <c><![CDATA[<br>]]></c> 
        ''' </summary>
        ''' <param name="s">String to set that may incorporate CRLF codes</param>
        ''' <remarks></remarks>
        Public Shared Function SetHtmlLineBreak( _
         ByVal s As String) As String
            If s Is Nothing Then
                Return Nothing
            End If
            ' The CRLF is kept after each <br> so the HTML source keeps its line layout. Only
            ' exact CRLF pairs match, so a lone CR or LF passes through unchanged; for example "a"
            ' CRLF "b" becomes "a<br>" CRLF "b".
            Return s.Replace(Microsoft.VisualBasic.vbCrLf, _
             "<br>" + Microsoft.VisualBasic.vbCrLf)
        End Function

        ''' <summary>
        ''' Sets SINGLE CRLF to <c><![CDATA[<br>]]></c>;
        ''' DOUBLED CRLF to <c><![CDATA[</p>]]></c>&<c><![CDATA[<p>]]></c>,
        ''' and encapsulate with <c><![CDATA[<p>]]></c> & <c><![CDATA[</p>]]></c> at the two ends.
        ''' </summary>
        ''' <param name="s">String to set that may incorporate CRLF codes
        ''' </param>
        ''' <param name="align">Horizontal align code</param>
        ''' <remarks></remarks>
        Public Shared Function SetHtmlParagraph( _
         ByVal s As String, _
         Optional ByVal align As HAlignment = HAlignment.NotSet) As String
            If s Is Nothing Then
                Return Nothing
            End If

            ' The delimiter starts as a closing tag plus an unfinished "<p". This lets the align
            ' attribute go in before ">" is appended further down.
            Dim sbDELIM As New System.Text.StringBuilder("</p><p")
            ' The default line spacing in Html is already double-spaced

            Dim sbABOPEN As New System.Text.StringBuilder
            sbABOPEN.Append("<p")
            ' The opening tag and the delimiter get the same attribute, so every paragraph carries
            ' the same alignment. The attribute value is written without quotes.
            If align <> HAlignment.NotSet Then
                sbABOPEN.Append(" align=")
                sbABOPEN.Append(XlatHAlignment(align))

                sbDELIM.Append(" align=")
                sbDELIM.Append(XlatHAlignment(align))
            End If
            sbABOPEN.Append(">")
            sbDELIM.Append(">")

            Dim sbAB As New System.Text.StringBuilder
            sbAB.Append(sbABOPEN.ToString)
            ' Only doubled CRLFs split paragraphs, and single CRLFs stay raw inside a paragraph.
            ' With Center, "a" CRLF CRLF "b" gives "<p align=center>a</p><p align=center>b</p>".
            ' Four CRLFs in a row produce two delimiters and therefore an empty paragraph between
            ' them.
            sbAB.Append(s.Replace(Microsoft.VisualBasic.vbCrLf & Microsoft.VisualBasic.vbCrLf, _
             sbDELIM.ToString))
            sbAB.Append("</p>")
            Return sbAB.ToString
        End Function

        ''' <summary>
        ''' Converts T-S-QL string (&amp;vbCrLf) to 
        ''' two ascii "\" and "n" chars SYMB_JS_LINEBREAK ("\n")
        ''' for display purpose in the JavaScript runtime function
        ''' window.alert().
        ''' </summary>
        Public Shared Function SetJsLineBreak( _
         ByVal s As String) As String
            If s Is Nothing Then
                Return Nothing
            End If

            Dim result As String
            ' CRLF is replaced first so each pair becomes one "\n" rather than two. The later
            ' passes then catch any lone CR or LF; for example "a" CRLF "b" CR "c" becomes
            ' a\nb\nc.
            result = s.Replace(Microsoft.VisualBasic.vbCrLf, _
             SYMB_JS_LINEBREAK)
            ' the following are for esoteric conversion
            result = result.Replace(Microsoft.VisualBasic.vbCr, _
             SYMB_JS_LINEBREAK)
            result = result.Replace(Microsoft.VisualBasic.vbLf, _
             SYMB_JS_LINEBREAK)
            Return result
        End Function

        ''' <summary>
        ''' Converts T-S-QL string (&amp;vbCrLf&amp;vbCrLf or 
        ''' doubled &amp;vbCr's or &amp;vbLf's) to
        ''' two literal "\n" (ascii 92,110) sequences "\n\n" 
        ''' SYMB_JS_PARAGRAPH for proper display in the JavaScript
        ''' runtime
        ''' </summary>
        Public Shared Function SetJsParagraph( _
         ByVal s As String) As String
            If s Is Nothing Then
                Return Nothing
            End If

            Dim result As String
            ' Only doubled breaks are converted here, and single CR, LF or CRLF characters are
            ' left as they are. Three CRs in a row become "\n\n" followed by one raw CR.
            result = s.Replace(Microsoft.VisualBasic.vbCrLf & _
             Microsoft.VisualBasic.vbCrLf, SYMB_JS_PARAGRAPH)
            result = result.Replace(Microsoft.VisualBasic.vbCr & _
             Microsoft.VisualBasic.vbCr, SYMB_JS_PARAGRAPH)
            result = result.Replace(Microsoft.VisualBasic.vbLf & _
             Microsoft.VisualBasic.vbLf, SYMB_JS_PARAGRAPH)
            Return result
        End Function
#End Region

#Region " Form Element Conversion "

        ''' <summary>
        ''' Server TextBox has a ReadOnly property and a BackColor, so locking sets ReadOnly and
        ''' paints the box gainsboro grey. This keeps the text visible rather than disabling the
        ''' box.
        ''' </summary>
        Public Overloads Shared Sub TextBoxConvert(ByRef TxtBox As System.Web.UI.WebControls.TextBox, _
                                                   ByVal enabled As Boolean)

            If enabled Then
                TxtBox.ReadOnly = False
                TxtBox.BackColor = System.Drawing.Color.White
            Else
                TxtBox.ReadOnly = True
                TxtBox.BackColor = System.Drawing.Color.Gainsboro
            End If
        End Sub

        Public Overloads Shared Sub TextBoxConvert(ByRef TxtBox As System.Web.UI.HtmlControls.HtmlInputText, _
                                                   ByVal enabled As Boolean)
            If enabled Then
                ' HtmlInputText has no ReadOnly property, so the raw readonly attribute is used.
                ' HTML treats the attribute's mere presence as read-only, which is why an empty
                ' value is enough; removing it re-enables editing.
                TxtBox.Attributes.Remove("readonly")
                TxtBox.Style.Add("background-color", "white")
            Else
                TxtBox.Attributes.Add("readonly", String.Empty)
                TxtBox.Style.Add("background-color", "gainsboro")
            End If
        End Sub

        ''' <summary>
        ''' Same attribute-and-colour approach as the HtmlInputText overload, applied to a textarea.
        ''' </summary>
        Public Overloads Shared Sub TextBoxConvert(ByRef TxtBox As System.Web.UI.HtmlControls.HtmlTextArea, _
                                                   ByVal enabled As Boolean)
            If enabled Then
                TxtBox.Attributes.Remove("readonly")
                TxtBox.Style.Add("background-color", "white")
            Else
                TxtBox.Attributes.Add("readonly", String.Empty)
                TxtBox.Style.Add("background-color", "gainsboro")
            End If
        End Sub

        ''' <summary>
        ''' Buttons, lists, check boxes, radios, link buttons and file inputs only toggle
        ''' enablement, with no colour change. Server controls take Enabled directly.
        ''' </summary>
        Public Overloads Shared Sub ButtonConvert(ByRef Sel As System.Web.UI.WebControls.Button, _
                                                  ByVal enabled As Boolean)
            Sel.Enabled = enabled

        End Sub

        Public Overloads Shared Sub ButtonConvert(ByRef Sel As System.Web.UI.HtmlControls.HtmlButton, _
                                                  ByVal enabled As Boolean)
            ' HtmlControls expose Disabled instead of Enabled, so the flag is inverted.
            Sel.Disabled = Not enabled
        End Sub

        Public Overloads Shared Sub ListBoxConvert(ByRef Sel As System.Web.UI.WebControls.ListBox, _
                                                   ByVal enabled As Boolean)
            Sel.Enabled = enabled
        End Sub

        Public Overloads Shared Sub ListBoxConvert(ByRef Sel As System.Web.UI.HtmlControls.HtmlSelect, _
                                                   ByVal enabled As Boolean)
            ' (enabled = False) is simply Not enabled, written another way.
            Sel.Disabled = (enabled = False)
        End Sub

        Public Overloads Shared Sub DropListConvert(ByRef Sel As System.Web.UI.WebControls.DropDownList, _
                                                    ByVal enabled As Boolean)
            Sel.Enabled = enabled
        End Sub

        Public Overloads Shared Sub DropListConvert(ByRef Sel As System.Web.UI.HtmlControls.HtmlSelect, _
                                                    ByVal enabled As Boolean)
            ' Same body as the HtmlSelect overload of ListBoxConvert, since both lists and
            ' drop-downs render as HtmlSelect.
            Sel.Disabled = (enabled = False)

        End Sub

        Public Overloads Shared Sub CheckBoxConvert(ByRef Chk As System.Web.UI.WebControls.CheckBox, _
                                                    ByVal enabled As Boolean)
            Chk.Enabled = enabled
        End Sub

        Public Overloads Shared Sub CheckBoxConvert(ByRef Chk As System.Web.UI.HtmlControls.HtmlInputCheckBox, _
                                                    ByVal enabled As Boolean)
            Chk.Disabled = Not enabled
        End Sub

        Public Overloads Shared Sub RadioButtonConvert( _
         ByRef Rad As System.Web.UI.WebControls.RadioButton, _
         ByVal enabled As Boolean)
            Rad.Enabled = enabled
        End Sub

        Public Overloads Shared Sub RadioButtonConvert( _
         ByRef Rad As System.Web.UI.HtmlControls.HtmlInputRadioButton, _
         ByVal enabled As Boolean)
            Rad.Disabled = Not enabled
        End Sub

        Public Overloads Shared Sub LinkButtonConvert( _
            ByRef LButton As System.Web.UI.WebControls.LinkButton, _
            ByVal enabled As Boolean)
            LButton.Enabled = enabled
        End Sub

        Public Overloads Shared Sub FileConvert( _
            ByRef fFile As System.Web.UI.HtmlControls.HtmlInputFile, _
            ByVal enabled As Boolean)
            fFile.Disabled = Not enabled
        End Sub


#End Region

#Region " DataGridView Themes "
        ''' <summary>
        ''' FormatDataGrid only acts on dgTmeOcean; dgTmeBrick is declared but gets no formatting.
        ''' </summary>
        Public Enum CustDataGridTheme
            dgTmeOcean = 1
            dgTmeBrick = 2
        End Enum

        Public Shared Sub FormatDataGrid( _
         ByRef dg As System.Web.UI.WebControls.DataGrid, _
         ByVal theme As CustDataGridTheme)
            ' Any theme other than dgTmeOcean returns without touching the grid.
            If theme = CustDataGridTheme.dgTmeOcean Then
                dg.BorderStyle = System.Web.UI.WebControls.BorderStyle.None
                dg.HeaderStyle.Font.Bold = True
                ' Colours are parsed from HTML hex strings by ColorTranslator: a bold header on a
                ' coloured band with white text, and alternating item rows set to white.
                dg.HeaderStyle.BackColor = System.Drawing.ColorTranslator.FromHtml("#0033CC")
                dg.HeaderStyle.ForeColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF")
                dg.BackColor = System.Drawing.ColorTranslator.FromHtml("#EEEEFF")
                dg.AlternatingItemStyle.BackColor = System.Drawing.ColorTranslator.FromHtml("#FFFFFF")
                dg.CellPadding = 3
                dg.CellSpacing = 0
                ' This overrides the None assigned at the start of the block, so the grid ends up
                ' with a solid border.
                dg.BorderStyle = System.Web.UI.WebControls.BorderStyle.Solid
            End If
        End Sub

#End Region

#Region " Path Manipulation "
        Public Shared Function GetBaseDir(ByVal url As System.Uri) As String
            ' it HAS TO be at the minimum directory/
            If url.Segments.Length >= 2 Then
                Dim sb As New System.Text.StringBuilder
                For i = 0 To url.Segments.Length - 2 Step 1
                    sb.Append(url.Segments(i))
                Next
                Return sb.ToString
            Else
                Return "/"
            End If
        End Function

        Public Shared Function GetAppRoot(ByVal url As System.Uri) As String
            ' it HAS TO be at the minimum directory/
            If url.Segments.Length >= 2 Then
                Return url.Segments(0) & url.Segments(1)
            Else
                Return "/"
            End If
        End Function
#End Region

#Region " DropDownListView Manupulation "
        Public Shared Sub DropDownListSelByValue( _
         ByRef sel As System.Web.UI.WebControls.DropDownList, _
         ByVal selectedValue As Object)

            Dim tmp As String
            ' A Nothing value skips the loop entirely, so the list keeps its current selection.
            If selectedValue Is Nothing Then
                tmp = String.Empty
            Else
                tmp = selectedValue.ToString
                Dim i As Integer
                For i = 0 To sel.Items.Count - 1 Step 1
                    ' String.Equals is an ordinal, case-sensitive comparison against the value's
                    ' ToString. For example, the integer 5 matches an item whose Value is "5".
                    ' Every matching item is selected and all others are cleared.
                    If sel.Items(i).Value.Equals(tmp) Then
                        sel.Items(i).Selected = True
                    Else
                        sel.Items(i).Selected = False
                    End If
                Next i
            End If
        End Sub
#End Region

    End Class
End Namespace
