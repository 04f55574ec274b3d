Namespace Common.DataGridCellxCellEnable
Public Class DataGridEnableTextBoxColumn
    Inherits DataGridTextBoxColumn

    ''' <summary>
    ''' Column index given by the caller and reported in events; it is not looked up from the grid.
    ''' </summary>
    Private _col As Integer
    Public Event CheckCellEnabled As EnableCellEventHandler

    Public Sub New(ByVal column As Integer)
        _col = column
    End Sub

#Region " Methods "
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        ' Call the normal Paint procedure, but change the backbrush to light gray for a disabled cell
        Try
            Dim enableEvent As DataGridEnableEventArgs
            ' Cells default to enabled, so with no handler attached every cell paints and edits
            ' normally.
            Dim enableValue As Boolean = True
            enableEvent = New DataGridEnableEventArgs(rowNum, Me._col, enableValue)
            ' Raised on every paint of every visible row, so handlers run often and should be
            ' cheap.
            RaiseEvent CheckCellEnabled(Me, enableEvent)

            If Not enableEvent.EnableValue Then
                ' Only the background changes; the text still paints with the normal fore brush.
                backBrush = System.Drawing.Brushes.LightGray
            End If
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, _
                                    ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, _
                                    ByVal instantText As String, ByVal cellIsVisible As Boolean)

        Dim enableEvent As DataGridEnableEventArgs
        Dim enableValue As Boolean = True
        enableEvent = New DataGridEnableEventArgs(rowNum, Me._col, enableValue)
        RaiseEvent CheckCellEnabled(Me, enableEvent)

        ' Call the normal Edit procedure only for an enabled cell
        If enableEvent.EnableValue Then
            MyBase.Edit(source, rowNum, bounds, [readOnly], instantText, cellIsVisible)
        End If

    End Sub

#End Region

#Region " Events "
    Public Delegate Sub EnableCellEventHandler(ByVal sender As Object, ByVal e As DataGridEnableEventArgs)
#End Region

End Class
End Namespace
