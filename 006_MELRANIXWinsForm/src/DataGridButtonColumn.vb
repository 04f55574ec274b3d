Imports System.ComponentModel

Public Class DataGridButtonColumn
    Inherits System.ComponentModel.Component

#Region " Windows.Forms.Class Designer generated code "

    ''' <summary>
    ''' Adding to the container means the container disposes this component along with its other
    ''' parts.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms.Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

    Partial Public Class ButtonColumn
        Inherits DataGridTextBoxColumn

        ''' <summary>
        ''' Raised with the DataGrid row and the column number held in m_ColumnIndex.
        ''' </summary>
        Public Event Click(ByVal sender As Object, ByVal e As DataGridColumnClickArgs)

        Private m_ColumnIndex As Integer
        Private rectPaint As New Rectangle
        Private fnt As New Font(Me.TextBox.Font.Name, Me.TextBox.Font.Size, FontStyle.Regular)
        Private WithEvents dg As DataGrid
        Private WithEvents tmrRedraw As New Timer
        Private ptRedraw As Point
        Public Property Font() As Font
            Get
                Return fnt
            End Get
            Set(ByVal Value As Font)
                fnt = Value
            End Set
        End Property
        Private mcBack As Color = Color.LightGray
        Public Property BackColor() As Color
            Get
                Return mcBack
            End Get
            Set(ByVal Value As Color)
                mcBack = Value
            End Set
        End Property
        Private mcFore As Color = SystemColors.ControlText
        Public Property ForeColor() As Color
            Get
                Return mcFore
            End Get
            Set(ByVal Value As Color)
                mcFore = Value
            End Set
        End Property

        ''' <summary>
        ''' Left empty so clicking the cell never opens the embedded text box; the cell behaves as a
        ''' button, not as editable text.
        ''' </summary>
        Protected Overrides Sub Edit(ByVal source As System.Windows.Forms.CurrencyManager, ByVal rowNum As Integer, _
                                     ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As Boolean, _
                                     ByVal instantText As String, ByVal cellIsVisible As Boolean)

        End Sub

        Public Sub New()
            AddHandler Me.TextBox.MouseDown, AddressOf dg_MouseDown 'add this to the oninit event
            ' In milliseconds; the timer is one-shot because the tick disables it first.
            tmrRedraw.Interval = 600
        End Sub

        Private Sub tmrRedraw_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrRedraw.Tick
            tmrRedraw.Enabled = False
            Dim rectCell As Rectangle  'Gets the cell rectangle so we can redraw it
            ' GetCellBounds takes row then column, so ptRedraw.X holds the row and ptRedraw.Y the
            ' column.
            rectCell = Me.DataGridTableStyle.DataGrid.GetCellBounds(ptRedraw.X, ptRedraw.Y)
            ' Only that one cell is invalidated, not the whole grid.
            Me.DataGridTableStyle.DataGrid.Invalidate(rectCell)

        End Sub
        Private Sub dg_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dg.MouseUp
            Dim DG_HTI As DataGrid.HitTestInfo
            ' Clicks on headers, captions or empty space give another hit type and raise no Click.
            DG_HTI = dg.HitTest(New Point(e.X, e.Y))

            'the column number will change if the Column is moved to a different position
            'so lets check against the original column number
            If DG_HTI.Column = m_ColumnIndex And DG_HTI.Type = DataGrid.HitTestType.Cell Then
                'HitTestType IS Cell
                RaiseEvent Click(Me, New DataGridColumnClickArgs(DG_HTI.Row, m_ColumnIndex))
            End If
        End Sub

        ''' <summary>
        ''' A press on a cell of this column paints that cell pressed until tmrRedraw repaints it.
        ''' </summary>
        Private Sub dg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dg.MouseDown
            Dim DG_HTI As DataGrid.HitTestInfo
            ' The point is taken to the grid's coordinates, whichever control raised the event.
            DG_HTI = dg.HitTest(dg.PointToClient(CType(sender, Control).PointToScreen(New Point(e.X, e.Y))))

            If DG_HTI.Column = m_ColumnIndex And DG_HTI.Type = DataGrid.HitTestType.Cell Then
                ptRedraw = New Point(DG_HTI.Row, m_ColumnIndex)
                rectPaint = dg.GetCellBounds(DG_HTI.Row, m_ColumnIndex)
                tmrRedraw.Enabled = True
                dg.Invalidate(rectPaint)
            End If
        End Sub

        ''' <summary>
        ''' Joins the grid whose mouse events the column follows, and keeps the column's position in
        ''' its table style as m_ColumnIndex.
        ''' </summary>
        Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
            MyBase.SetDataGridInColumn(value)
            dg = value
            If Not Me.DataGridTableStyle Is Nothing Then
                m_ColumnIndex = Me.DataGridTableStyle.GridColumnStyles.IndexOf(Me)
            End If
        End Sub

        ''' <summary>
        ''' Draws the cell as a button with its text (NullText where the row holds none), pushed
        ''' while the pressed cell waits for its redraw.
        ''' </summary>
        Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, _
                                                ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, _
                                                ByVal alignToRight As Boolean)
            Dim text As String = Infrastructure.Formatter.ReplaceNullString(GetColumnValueAtRow(source, rowNum))
            If text = "" Then text = Me.NullText
            Dim style As Border3DStyle = Border3DStyle.Raised
            If tmrRedraw.Enabled And ptRedraw.X = rowNum Then style = Border3DStyle.Sunken

            Using back As New SolidBrush(mcBack), fore As New SolidBrush(mcFore), format As New StringFormat
                g.FillRectangle(back, bounds)
                ControlPaint.DrawBorder3D(g, bounds, style)
                format.Alignment = StringAlignment.Center
                format.LineAlignment = StringAlignment.Center
                g.DrawString(text, fnt, fore, RectangleF.op_Implicit(bounds), format)
            End Using
        End Sub


    End Class

    ''' <summary>
    ''' Row and column are fixed at construction and cannot be changed by handlers.
    ''' </summary>
    Public Class DataGridColumnClickArgs
        Inherits EventArgs

        Private mintRow, mintCol As Integer
        Public ReadOnly Property Row() As Integer
            Get
                Return mintRow
            End Get
        End Property

        Public ReadOnly Property Column() As Integer
            Get
                Return mintCol
            End Get
        End Property

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            mintRow = row
            mintCol = col
        End Sub
    End Class
End Class
