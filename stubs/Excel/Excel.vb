' Stand-in for the early-bound Excel interop (Application, Workbooks, Workbook, Worksheet, Range): only the
' members MELRANIX's ExcelFileLayoutObject names. Cells live in memory; Open / Save / SaveAs read and write the
' first work sheet of the file with NPOI.
Imports NPOI.SS.UserModel

Namespace Excel

    Public Class Application
        Public ReadOnly Workbooks As New Workbooks
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(ByVal path As String) As Workbook
            Dim wb As New Workbook(path)
            Using fs As New System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim sheet As ISheet = WorkbookFactory.Create(fs).GetSheetAt(0)
                For Each row As IRow In sheet
                    For Each cell As ICell In row.Cells
                        wb.Sheet.SetValue(cell.RowIndex + 1, cell.ColumnIndex + 1, cell.ToString())
                    Next
                Next
            End Using
            Return wb
        End Function
        Public Function Add() As Workbook
            Return New Workbook(Nothing)
        End Function
        Public Sub Close()
        End Sub
    End Class

    Public Class Workbook
        Private m_Path As String
        Friend ReadOnly Sheet As New Worksheet
        Friend Sub New(ByVal path As String)
            m_Path = path
        End Sub
        Public ReadOnly Property Sheets() As Sheets
            Get
                Return New Sheets(Sheet)
            End Get
        End Property
        Public Sub Save()
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim target As ISheet = wb.CreateSheet("Sheet1")
            For Each kv As KeyValuePair(Of Long, Object) In Sheet.Values
                Dim r As Integer = CInt(kv.Key \ Worksheet.Width) - 1
                Dim c As Integer = CInt(kv.Key Mod Worksheet.Width) - 1
                Dim row As IRow = If(target.GetRow(r), target.CreateRow(r))
                row.CreateCell(c).SetCellValue(Convert.ToString(kv.Value))
            Next
            Using fs As System.IO.FileStream = System.IO.File.Create(m_Path)
                wb.Write(fs)
            End Using
        End Sub
        Public Sub SaveAs(ByVal path As String)
            m_Path = path
            Save()
        End Sub
        Public Sub Close(Optional ByVal saveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly m_Sheet As Worksheet
        Friend Sub New(ByVal sheet As Worksheet)
            m_Sheet = sheet
        End Sub
        ''' <summary>The workbook holds one work sheet, number 1.</summary>
        Public Function Item(ByVal index As Object) As Object
            Return m_Sheet
        End Function
    End Class

    Public Class Worksheet
        Friend Const Width As Long = 100000
        Friend ReadOnly Values As New SortedDictionary(Of Long, Object)
        Friend Function GetValue(ByVal row As Integer, ByVal col As Integer) As Object
            Dim v As Object = Nothing
            Values.TryGetValue(row * Width + col, v)
            Return v
        End Function
        Friend Sub SetValue(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
            Values(row * Width + col) = value
        End Sub
        Public ReadOnly Property Cells() As Range
            Get
                Return New Range(Me, 1, 1, Integer.MaxValue, Integer.MaxValue, Range.Kind.Cells)
            End Get
        End Property
        ''' <summary>From A1 to the last row and column that hold a value.</summary>
        Public ReadOnly Property UsedRange() As Range
            Get
                Dim rows, cols As Integer
                For Each key As Long In Values.Keys
                    rows = Math.Max(rows, CInt(key \ Width))
                    cols = Math.Max(cols, CInt(key Mod Width))
                Next
                Return New Range(Me, 1, 1, rows, cols, Range.Kind.Cells)
            End Get
        End Property
    End Class

    ''' <summary>A block of cells, seen as cells, as rows or as columns.</summary>
    Public Class Range
        Friend Enum Kind
            Cells
            Rows
            Columns
        End Enum
        Private ReadOnly m_Sheet As Worksheet
        Private ReadOnly m_Row, m_Col, m_RowCount, m_ColCount As Integer
        Private ReadOnly m_Kind As Kind
        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal col As Integer, ByVal rowCount As Integer, ByVal colCount As Integer, ByVal kind As Kind)
            m_Sheet = sheet : m_Row = row : m_Col = col : m_RowCount = rowCount : m_ColCount = colCount : m_Kind = kind
        End Sub

        ''' <summary>Rows.Item(n) is row n of the block; otherwise Item(r, c) is one cell, and setting it sets its value.</summary>
        Default Public Property Item(ByVal rowIndex As Object, Optional ByVal columnIndex As Object = Nothing) As Object
            Get
                If m_Kind = Kind.Rows Then Return New Range(m_Sheet, m_Row + CInt(rowIndex) - 1, m_Col, 1, m_ColCount, Kind.Cells)
                Return New Range(m_Sheet, m_Row + CInt(rowIndex) - 1, m_Col + CInt(columnIndex) - 1, 1, 1, Kind.Cells)
            End Get
            Set(ByVal value As Object)
                m_Sheet.SetValue(m_Row + CInt(rowIndex) - 1, m_Col + CInt(columnIndex) - 1, value)
            End Set
        End Property
        Public ReadOnly Property Count() As Integer
            Get
                Return If(m_Kind = Kind.Rows, m_RowCount, If(m_Kind = Kind.Columns, m_ColCount, m_RowCount * m_ColCount))
            End Get
        End Property
        Public ReadOnly Property Rows() As Range
            Get
                Return New Range(m_Sheet, m_Row, m_Col, m_RowCount, m_ColCount, Kind.Rows)
            End Get
        End Property
        Public ReadOnly Property Columns() As Range
            Get
                Return New Range(m_Sheet, m_Row, m_Col, m_RowCount, m_ColCount, Kind.Columns)
            End Get
        End Property
        Public ReadOnly Property Cells() As Range
            Get
                Return New Range(m_Sheet, m_Row, m_Col, m_RowCount, m_ColCount, Kind.Cells)
            End Get
        End Property
        Public Property Value() As Object
            Get
                Return m_Sheet.GetValue(m_Row, m_Col)
            End Get
            Set(ByVal v As Object)
                m_Sheet.SetValue(m_Row, m_Col, v)
            End Set
        End Property
    End Class

End Namespace
