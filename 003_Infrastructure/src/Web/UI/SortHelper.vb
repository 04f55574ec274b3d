' Keeps a sort field and direction for each grid column index and turns them into "field ASC" or
' "field DESC" expressions for a DataView. SetSortColumn fills the column table, and the
' GetSortExpression overloads read it and can flip a column's direction in place.
' GetSortedDataView applies one column's expression and records that column as FirstActiveSorted.
Namespace Web.UI
<Serializable()> _
Public Class SortHelper

  <Serializable()>
  Public Class SortProp
    Public sortOrder As SortOrderTypeEnum = SortOrderTypeEnum.sotSortAsc
    Public sortFieldName As String

    Public Sub New(ByVal fieldName As String, ByVal sortOrder As SortOrderTypeEnum)
      sortFieldName = fieldName
      Me.sortOrder = sortOrder
    End Sub

    Public ReadOnly Property Expression() As String
      Get
        ' For field "Name" with sotSortAsc this gives "Name ASC"; after InvertSortOrder, "Name
        ' DESC".
        Return sortFieldName + " " + IIf(sortOrder = SortOrderTypeEnum.sotSortAsc, "ASC", "DESC")
      End Get
    End Property

    Public Sub InvertSortOrder()
      If sortOrder = SortOrderTypeEnum.sotSortAsc Then
        sortOrder = SortOrderTypeEnum.sotSortDesc
      Else
        sortOrder = SortOrderTypeEnum.sotSortAsc
      End If
    End Sub

  End Class

  Public Enum SortOrderTypeEnum As Integer
    sotSortAsc = 1
    sotSortDesc = 2
  End Enum

  Private m_columns As Hashtable
  Private m_FirstActiveSorted As Integer

  Public ReadOnly Property FirstActiveSorted() As Integer
    Get
      Return m_FirstActiveSorted
    End Get
  End Property

  Public Sub New(ByVal columns As Integer)
    ' The count is only an initial capacity and places no limit on column indexes.
    m_columns = New Hashtable(columns)
    m_FirstActiveSorted = 0
  End Sub

  Public Sub SetSortColumn(ByVal column As Integer, ByVal fieldName As String, ByVal sortOrderType As SortOrderTypeEnum)
    Dim sp As SortProp

    ' A column is accepted when it is already set or its index is at least the number of columns
    ' already set. With 0 and 1 set, 0 is replaced and 2 is accepted, so new columns must be added
    ' in rising order.
    If column > (m_columns.Count - 1) OrElse m_columns.ContainsKey(column) Then
      sp = New SortProp(fieldName, sortOrderType)

      If m_columns.ContainsKey(column) Then
        m_columns(column) = sp
      Else
        m_columns.Add(column, sp)
      End If

    Else
      Throw New Exception("Sort Helper column index out of bound.")
    End If
  End Sub

  Public Function GetSortExpression() As String
    Return GetSortExpression(False)
  End Function

  Public Function GetSortExpression(ByVal column As Integer, ByVal invertSort As Boolean) As String
    Dim ret As String
    Dim sp As SortProp

    If m_columns.ContainsKey(column) Then
      sp = CType(m_columns(column), SortProp)
      ' The flip is stored, so each call with invertSort True toggles the column between ASC and
      ' DESC.
      If invertSort Then
        sp.InvertSortOrder()
        m_columns(column) = sp
      End If
      ret = sp.Expression

    Else
      Throw New Exception("No expression can build for selected column.")
    End If

    Return ret
  End Function

  ''' <summary>
  ''' Scans indexes from 0 up to one less than the number of set columns and uses the first one that
  ''' is set. With columns 0 and 2 set, it returns column 0's expression. If no index in that range
  ''' is set, it returns an empty string.
  ''' </summary>
  Public Function GetSortExpression(ByVal invert As Boolean) As String
    Dim ct As Integer = 0
    Dim ret As String = ""
    Dim found As Boolean

    While (ct < m_columns.Count) And (Not found)
      If m_columns.ContainsKey(ct) Then
        ret = GetSortExpression(ct, invert)
        found = True
      End If
      ct = ct + 1
    End While

    Return ret
  End Function

  Public Function GetSortOrderStatus(ByVal column As Integer) As SortOrderTypeEnum
    If m_columns.ContainsKey(column) Then
      Return CType(m_columns(column), SortProp).sortOrder
    Else
      Throw New Exception("Sort Helper column index out of bound.")
    End If

  End Function

  Public Function GetSortedDataView(ByRef dt As DataTable, _
                                     ByVal selectedColumn As Integer, ByVal invertSort As Boolean) As DataView
    Dim dv As DataView
    dv = New DataView(dt)
    ' FirstActiveSorted is updated before the expression is built, so it changes even when that
    ' call throws for an unset column.
    m_FirstActiveSorted = selectedColumn
    dv.Sort = GetSortExpression(selectedColumn, invertSort)
    Return dv
  End Function

End Class
End Namespace
