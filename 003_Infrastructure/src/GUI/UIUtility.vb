#Region "Import"
Imports System
Imports System.Windows.Forms
Imports System.Drawing
#End Region


Namespace GUI
''' <summary>
''' UIUtility class  is a collection of static function for manipulating UI issues
''' </summary>
''' <remarks></remarks>
Public Class UIUtility

    ''' <summary>
    ''' This function set the grid table style of given grid
    ''' </summary>
    ''' <param name="grid">grid for setting style</param>
    ''' <param name="editable">boolean flag to set the grid whether editable or not</param>
    ''' <remarks></remarks>
    Public Shared Sub ApplyDataGridFormatToTableStyles(ByVal grid As DataGrid, ByVal editable As Boolean)

        ' Set up of Table and Column Style.
        Dim tableStyle As DataGridTableStyle
        Dim columnStyle As DataGridColumnStyle
        Dim columnStyles As GridColumnStylesCollection
        Dim textColumnStyle As DataGridTextBoxColumn

        ' A DataGridTableStyle carries its own colours, which the grid shows in place of its own
        ' while that style is in use, so the grid's colours are copied onto every style. A grid
        ' with no table styles is left unchanged.
        For Each tableStyle In grid.TableStyles
            tableStyle.AlternatingBackColor = grid.AlternatingBackColor
            tableStyle.BackColor = grid.BackColor
            tableStyle.ForeColor = grid.ForeColor
            tableStyle.GridLineColor = grid.GridLineColor
            tableStyle.HeaderBackColor = grid.HeaderBackColor
            tableStyle.HeaderForeColor = grid.HeaderForeColor
            tableStyle.LinkColor = grid.LinkColor
            tableStyle.SelectionBackColor = grid.SelectionBackColor
            tableStyle.SelectionForeColor = grid.SelectionForeColor
            ' Only DataGridTextBoxColumn columns are locked, by disabling their edit TextBox.
            ' Columns of any other type stay editable.
            If Not editable Then
                columnStyles = tableStyle.GridColumnStyles
                For Each columnStyle In columnStyles
                    ' Disable text fields.
                    textColumnStyle = TryCast(columnStyle, DataGridTextBoxColumn)
                    If textColumnStyle IsNot Nothing Then
                        textColumnStyle.TextBox.Enabled = False
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' This function set the grid table style of given grid
    ''' </summary>
    ''' <param name="grid">grid for setting style</param>
    ''' <param name="editable">boolean flag to set the grid whether editable or not</param>
    ''' <remarks></remarks>
    Public Shared Sub ApplyDataGridFormatToTableStyle(ByVal grid As DataGrid, ByVal editable As Boolean)

        ' Set up of Table and Column Style.
        Dim tableStyle As DataGridTableStyle
        Dim columnStyle As DataGridColumnStyle
        Dim columnStyles As GridColumnStylesCollection
        Dim textColumnStyle As DataGridTextBoxColumn

        ' The grid-level settings below are written through each style's DataGrid. They take
        ' effect only when the grid has at least one table style, and are written again once per
        ' style.
        For Each tableStyle In grid.TableStyles

            tableStyle.AlternatingBackColor = Color.GhostWhite
            tableStyle.BackColor = Color.GhostWhite
            tableStyle.DataGrid.BackgroundColor = Color.Lavender
            tableStyle.DataGrid.CaptionBackColor = Color.RoyalBlue
            tableStyle.DataGrid.CaptionForeColor = Color.Lavender
            tableStyle.ForeColor = Color.MidnightBlue
            tableStyle.GridLineColor = Color.RoyalBlue
            tableStyle.HeaderBackColor = Color.MidnightBlue
            tableStyle.HeaderForeColor = Color.Lavender
            tableStyle.LinkColor = Color.Teal
            tableStyle.DataGrid.BorderStyle = BorderStyle.None
            tableStyle.DataGrid.FlatMode = True
            tableStyle.GridLineStyle = DataGridLineStyle.Solid
            tableStyle.DataGrid.ParentRowsBackColor = Color.Lavender
            tableStyle.DataGrid.ParentRowsForeColor = Color.MidnightBlue
            tableStyle.SelectionBackColor = Color.Teal
            tableStyle.SelectionForeColor = Color.PaleGreen
            ' Body, header and caption use the same face at 9 points; header and caption are bold.
            tableStyle.DataGrid.Font = New Font("新細明體", 9)
            tableStyle.DataGrid.HeaderFont = New Font("新細明體", 9, FontStyle.Bold)
            tableStyle.DataGrid.CaptionFont = New Font("新細明體", 9, FontStyle.Bold)
            ' Applies to rows drawn with this style only.
            tableStyle.PreferredRowHeight = 20


            If Not editable Then
                columnStyles = tableStyle.GridColumnStyles
                For Each columnStyle In columnStyles
                    ' Disable text fields.
                    textColumnStyle = TryCast(columnStyle, DataGridTextBoxColumn)
                    If textColumnStyle IsNot Nothing Then
                        textColumnStyle.TextBox.Enabled = False
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Setting Enabled to False and then True leaves it as it was. A disabled grid is skipped, so
    ''' this call never switches on a grid that was disabled elsewhere. The current cell's edit is
    ''' then ended and the current row, a new one included, committed to the bound list, as
    ''' leaving the grid does (a toolbar or menu click takes no focus from the grid); a new row
    ''' that nothing was typed into is dropped, as leaving the grid drops it.
    ''' </summary>
    Public Shared Sub ApplyDataGridChanges(ByVal grid As DataGrid)
        If grid.Enabled Then
            grid.Enabled = False
            grid.Enabled = True
            grid.EndEdit(grid.TableStyles(0).GridColumnStyles(grid.CurrentCell.ColumnNumber), grid.CurrentCell.RowNumber, False)
            Dim manager As CurrencyManager = CType(grid.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager)
            Dim current As System.Data.DataRowView = If(manager.Count > 0, TryCast(manager.Current, System.Data.DataRowView), Nothing)
            If current IsNot Nothing AndAlso current.IsNew AndAlso CType(current.Row.ItemArray, System.Collections.IStructuralEquatable).Equals(current.Row.Table.NewRow().ItemArray, System.Collections.StructuralComparisons.StructuralEqualityComparer) Then
                manager.CancelCurrentEdit()
            Else
                manager.EndCurrentEdit()
            End If
        End If
    End Sub

End Class
End Namespace
