Imports System.IO
Imports System.Text
Imports ExcelDataReader
Imports NPOI.SS.UserModel

Namespace ADOConnection.Dao
''' <summary>
''' Reads and writes the import and export files as tables: a folder of comma-separated text files (each
''' file a table) or an Excel workbook (each work sheet a table). Reading hands the Excel formats to
''' ExcelDataReader; a written work sheet is an .xls made with NPOI, saved at CloseConnection.
''' </summary>
Public Class ADOConnectionDao
    Private ReadOnly m_IsTextFile As Boolean
    Private ReadOnly m_FirstRowIsData As Boolean
    Private m_DataSource As String
    Private m_Connected As Boolean
    Private m_Workbook As IWorkbook

    ''' <param name="isTextFile">True: the data source is a folder and a table is a text file in it; False: the data source is a workbook.</param>
    ''' <param name="firstRowIsData">True: the first row is read as a record like the others (the callers take it as their header
    ''' record); False: a work sheet's first row holds the column names.</param>
    Public Sub New(ByVal isTextFile As Boolean, ByVal firstRowIsData As Boolean)
        m_IsTextFile = isTextFile
        m_FirstRowIsData = firstRowIsData
    End Sub

    Public Sub SetDataSource(ByVal dataSource As String)
        m_DataSource = dataSource
    End Sub

    Public Sub MakeConnection()
        If m_IsTextFile Then
            If Not Directory.Exists(m_DataSource) Then Throw New DirectoryNotFoundException(m_DataSource)
        ElseIf m_FirstRowIsData AndAlso Not File.Exists(m_DataSource) Then
            Throw New FileNotFoundException(m_DataSource)
        End If
        m_Connected = True
    End Sub

    Public Sub CloseConnection()
        If m_Workbook IsNot Nothing Then
            Using fs As FileStream = File.Create(m_DataSource)
                m_Workbook.Write(fs)
            End Using
            m_Workbook = Nothing
        End If
        m_Connected = False
    End Sub

    ''' <summary>The work sheet names of the workbook, in order.</summary>
    Public Function GetWorkSheetList() As ArrayList
        Dim list As New ArrayList
        Using reader As IExcelDataReader = OpenReader()
            Do
                list.Add(reader.Name)
            Loop While reader.NextResult()
        End Using
        Return list
    End Function

    ''' <summary>
    ''' A whole table: the rows of a text file of the folder, or of a work sheet (a trailing "$" of its name is
    ''' ignored). Columns are F1, F2, ... when the first row is data; cells stay as the file holds them.
    ''' </summary>
    Public Function GetExcelCSVDataTable(ByVal tableName As String) As DataTable
        CheckConnected()
        Dim rows As New List(Of Object())
        If m_IsTextFile Then
            Using parser As New FileIO.TextFieldParser(Path.Combine(m_DataSource, tableName), Encoding.Default, True)
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = True
                While Not parser.EndOfData
                    rows.Add(parser.ReadFields())
                End While
            End Using
        Else
            Dim sheet As String = tableName.TrimEnd("$"c)
            Using reader As IExcelDataReader = OpenReader()
                Do
                    If String.Compare(reader.Name, sheet, True) = 0 Then
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            For i As Integer = 0 To values.Length - 1
                                values(i) = reader.GetValue(i)
                            Next
                            rows.Add(values)
                        End While
                        Exit Do
                    End If
                    If Not reader.NextResult() Then Throw New ArgumentException("No work sheet named " & tableName)
                Loop
            End Using
        End If
        Return ToDataTable(rows)
    End Function

    Private Function ToDataTable(ByVal rows As List(Of Object())) As DataTable
        Dim dt As New DataTable(Path.GetFileNameWithoutExtension(m_DataSource))
        Dim first As Integer = 0
        Dim width As Integer = 0
        For Each r As Object() In rows
            width = Math.Max(width, r.Length)
        Next
        For i As Integer = 0 To width - 1
            Dim name As String = "F" & (i + 1)
            If Not m_FirstRowIsData AndAlso rows.Count > 0 AndAlso i < rows(0).Length AndAlso rows(0)(i) IsNot Nothing Then
                name = rows(0)(i).ToString()
            End If
            dt.Columns.Add(name, GetType(Object))
        Next
        If Not m_FirstRowIsData Then first = 1
        For i As Integer = first To rows.Count - 1
            Dim row As DataRow = dt.NewRow()
            For j As Integer = 0 To rows(i).Length - 1
                row(j) = If(rows(i)(j), DBNull.Value)
            Next
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

    Private Function OpenReader() As IExcelDataReader
        CheckConnected()
        Dim fs As New FileStream(m_DataSource, FileMode.Open, FileAccess.Read)
        Return ExcelReaderFactory.CreateReader(fs)
    End Function

    Private Sub CheckConnected()
        If Not m_Connected Then Throw New InvalidOperationException("MakeConnection has not been called.")
    End Sub

    ''' <summary>A name usable as a work sheet and table name: characters other than letters, digits and _ become _.</summary>
    Public Function ReplaceSpecialChar(ByVal name As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In Formatter.ReplaceNullString(name)
            sb.Append(If(Char.IsLetterOrDigit(c) OrElse c = "_"c, c, "_"c))
        Next
        If sb.Length = 0 Then sb.Append("_")
        If sb.Length > 31 Then sb.Length = 31
        Return sb.ToString()
    End Function

    ''' <summary>Adds a work sheet whose first row holds the column names; an existing sheet of that name is an error.</summary>
    Public Function CreateWorkSheet(ByVal sheetName As String, ByVal columns As ArrayList) As Boolean
        CheckConnected()
        If m_Workbook Is Nothing Then
            If File.Exists(m_DataSource) AndAlso New FileInfo(m_DataSource).Length > 0 Then
                Using fs As New FileStream(m_DataSource, FileMode.Open, FileAccess.Read)
                    m_Workbook = New NPOI.HSSF.UserModel.HSSFWorkbook(fs)
                End Using
            Else
                m_Workbook = New NPOI.HSSF.UserModel.HSSFWorkbook()
            End If
        End If
        If m_Workbook.GetSheet(sheetName) IsNot Nothing Then Throw New InvalidOperationException("Table '" & sheetName & "' already exists.")
        Dim header As IRow = m_Workbook.CreateSheet(sheetName).CreateRow(0)
        For i As Integer = 0 To columns.Count - 1
            header.CreateCell(i).SetCellValue(CStr(columns(i)))
        Next
        Return True
    End Function

    ''' <summary>Runs " INSERT INTO sheet VALUES ('v1','v2',...)": the values go into the next row of the work sheet.</summary>
    Public Sub InsertWorkSheet(ByVal sql As String)
        CheckConnected()
        Dim m As RegularExpressions.Match = RegularExpressions.Regex.Match(sql, "^\s*INSERT\s+INTO\s+(\S+)\s+VALUES\s*\((.*)\)\s*$", RegularExpressions.RegexOptions.IgnoreCase Or RegularExpressions.RegexOptions.Singleline)
        If Not m.Success Then Throw New ArgumentException("Not an INSERT INTO ... VALUES (...) statement: " & sql)
        Dim sheet As ISheet = If(m_Workbook Is Nothing, Nothing, m_Workbook.GetSheet(m.Groups(1).Value))
        If sheet Is Nothing Then Throw New ArgumentException("No work sheet named " & m.Groups(1).Value)
        Dim row As IRow = sheet.CreateRow(sheet.LastRowNum + 1)
        Dim values As RegularExpressions.MatchCollection = RegularExpressions.Regex.Matches(m.Groups(2).Value, "\s*(?:'((?:[^']|'')*)'|(NULL)|([^,]*?))\s*(?:,|$)", RegularExpressions.RegexOptions.IgnoreCase)
        Dim col As Integer = 0
        For Each v As RegularExpressions.Match In values
            If v.Length = 0 Then Continue For
            If v.Groups(1).Success Then
                row.CreateCell(col).SetCellValue(v.Groups(1).Value.Replace("''", "'"))
            ElseIf Not v.Groups(2).Success Then
                row.CreateCell(col).SetCellValue(v.Groups(3).Value)
            End If
            col += 1
        Next
    End Sub

End Class
End Namespace
