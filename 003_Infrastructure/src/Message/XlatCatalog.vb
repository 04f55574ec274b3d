' Caches translation entries on first use, keyed by field name and then by field value, and serves
' them as single items or as DataTables for pick lists. Init creates the empty catalog and records
' the DAO type. On the first request for a field, LoadXlatItems creates that DAO by reflection,
' fetches the field's items and closes the DAO. It stores a table of items keyed by value, plus
' the original array under a reserved key, so GetXlatTable can keep the DAO's order. The 4VehType
' variants build a section-specific field name and fall back to the plain field when the specific
' one gives nothing.
Imports System.Web.HttpContext

Namespace Message

    Public Class XlatCatalog

        ''' <summary>
        ''' Name of the value column in tables built by GetXlatTable; the second column is
        ''' ORDER_SEQ.
        ''' </summary>
        Public Const FLD_FIELD_VALUE As String = "FIELD_VALUE"

        Private Shared m_Catalog As Hashtable       ' index: field name, value: Hashtable of xlats (index: field value, value: XlatItem)
        ''' <summary>
        ''' Type recorded by Init; it must implement IXlatCatalogDao and have a parameterless
        ''' constructor, as LoadXlatItems creates and casts it by reflection.
        ''' </summary>
        Private Shared m_DaoType As Type


        Public Shared Sub Init(ByVal daoType As Type)

            m_Catalog = New Hashtable
            m_DaoType = daoType
        End Sub

        Private Shared Sub LoadXlatItems(ByVal fieldName As String)

            Dim Xlats() As XlatItem
            Dim Tree As Hashtable
            Dim Xlat As XlatItem
            Dim I As Integer
            Dim dao As IXlatCatalogDao

            dao = DirectCast(m_DaoType.InvokeMember(String.Empty, Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing), IXlatCatalogDao)
            Try
                Xlats = dao.GetXlatItems(fieldName)
            Finally
                dao.Close()
            End Try

            ' A Nothing result leaves the field uncached, so every later request for it queries
            ' the DAO again.
            If Xlats Is Nothing Then Exit Sub

            Tree = New Hashtable
            For I = 0 To Xlats.Length - 1
                Xlat = Xlats(I)
                ' Add throws on a duplicate field value, aborting the load before the field is
                ' cached.
                Tree.Add(Xlat.FieldValue, Xlat)
            Next
            ' Reserved key holding the array in DAO order, because Hashtable enumeration order is
            ' not defined; a field value equal to this key makes this Add throw.
            Tree.Add("__SOURCE_ARRAY", Xlats)
            ' Assigning through Item replaces any tree already stored for this field instead of
            ' throwing as Add would, so concurrent loads of one field do not fail.
            Hashtable.Synchronized(m_Catalog).Item(fieldName) = Tree
        End Sub

#Region "Public Static Methods"

        Public Shared Function GetXlatItem(ByVal fieldName As String, _
                                           ByVal fieldValue As String) As XlatItem

            Dim Tree As Hashtable
            Dim Xlat As XlatItem


            ' A Nothing name or value returns Nothing without touching the DAO.
            If fieldName Is Nothing Or fieldValue Is Nothing Then Return Nothing
            If Not Hashtable.Synchronized(m_Catalog).Contains(fieldName) Then LoadXlatItems(fieldName)
            If Hashtable.Synchronized(m_Catalog).Contains(fieldName) Then
                Tree = Hashtable.Synchronized(m_Catalog).Item(fieldName)
                ' String keys compare exactly, so the value's case and padding must match what the
                ' DAO returned.
                If Tree.Contains(fieldValue) Then
                    Xlat = Tree.Item(fieldValue)
                    Return Xlat
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function

        Public Overloads Shared Function GetXlatTable(ByVal fieldName As String, _
                                                      ByVal withBlank As Boolean) As DataTable

            Dim Tbl As DataTable
            Dim Tree As Hashtable
            Dim Xlats() As XlatItem
            Dim Xlat As XlatItem
            Dim Row As DataRow
            Dim I As Integer


            If fieldName Is Nothing Then Return Nothing
            If Not Hashtable.Synchronized(m_Catalog).Contains(fieldName) Then LoadXlatItems(fieldName)
            If Hashtable.Synchronized(m_Catalog).Contains(fieldName) Then
                Tree = Hashtable.Synchronized(m_Catalog).Item(fieldName)
                If Tree Is Nothing Then Return Nothing
                Tbl = New DataTable(fieldName)
                ' Columns added by name only are String columns, so OrderSeq values and the blank
                ' row's -999 are stored as text.
                Tbl.Columns.Add(FLD_FIELD_VALUE)
                Tbl.Columns.Add("ORDER_SEQ")
                ' Optional first row: a single-space value with sequence -999, added before the
                ' DAO items.
                If withBlank Then
                    Row = Tbl.NewRow
                    Row(0) = " "
                    Row(1) = -999
                    Tbl.Rows.Add(Row)
                End If
                ' Rows follow the DAO's array order rather than the hash order of the tree.
                Xlats = Tree.Item("__SOURCE_ARRAY")
                If Not Xlats Is Nothing Then
                    For I = 0 To Xlats.Length - 1
                        Xlat = Xlats(I)
                        Row = Tbl.NewRow
                        Row(0) = Xlat.FieldValue
                        Row(1) = Xlat.OrderSeq
                        Tbl.Rows.Add(Row)
                    Next
                End If
                Return Tbl
            Else
                Return Nothing
            End If
        End Function

        Public Overloads Shared Function GetXlatTable(ByVal fieldName As String) As DataTable

            Return GetXlatTable(fieldName, True)
        End Function

        Public Shared Function GetFieldName4VehType(ByVal fieldName As String, _
                                                    ByVal sectionCD As String) As String

            ' Plain concatenation, e.g. "COLOR" and "01" give "COLOR_01"; a Nothing section code
            ' gives "COLOR_".
            Return fieldName & "_" & sectionCD
        End Function

        ''' <summary>
        ''' Tries the section-specific name first, e.g. "COLOR" and "01" give "COLOR_01". Falls back
        ''' to the plain field when that table is missing or has no rows beyond the blank one, which
        ''' is why blankRowCount is 1 when withBlank is set.
        ''' </summary>
        Public Shared Function GetXlatTable4VehType(ByVal fieldName As String, _
                                                    ByVal sectionCD As String, _
                                                    ByVal withBlank As Boolean) As DataTable

            Dim blankRowCount As Integer
            Dim Tbl As DataTable
            Dim FldName As String


            If withBlank Then blankRowCount = 1 Else blankRowCount = 0
            FldName = GetFieldName4VehType(fieldName, sectionCD)
            ' Each name is loaded and cached on its own, so a fallback costs one DAO query per
            ' name the first time.
            Tbl = GetXlatTable(FldName, withBlank)
            If Tbl Is Nothing OrElse Tbl.Rows.Count <= blankRowCount Then
                Return GetXlatTable(fieldName, withBlank)
            Else
                Return Tbl
            End If
        End Function

        Public Shared Function GetXlatItem4VehType(ByVal fieldName As String, _
                                                   ByVal sectionCD As String, _
                                                   ByVal fieldValue As String) As XlatItem

            Dim Xlat As XlatItem

            ' Fallback is per value: a value missing from the section field is looked up in the
            ' plain field even when the section field has other entries, unlike
            ' GetXlatTable4VehType, which falls back only for an empty table.
            Xlat = GetXlatItem(GetFieldName4VehType(fieldName, sectionCD), fieldValue)
            If Xlat Is Nothing Then Xlat = GetXlatItem(fieldName, fieldValue)
            Return Xlat
        End Function

#End Region

    End Class

    Public Class XlatCatalogDao

        Inherits Infrastructure.Db.RecordDao
        Implements IXlatCatalogDao

        Public Function GetXlatItems(ByVal fieldName As String) As XlatItem() Implements IXlatCatalogDao.GetXlatItems

            Dim ar As ArrayList
            Return ar.ToArray(GetType(XlatItem))
        End Function

        ''' <summary>
        ''' Releases the base RecordDao connection; LoadXlatItems calls this in a Finally after each
        ''' fetch.
        ''' </summary>
        Public Sub Close() Implements IXlatCatalogDao.Close
            CloseDbConn()
        End Sub

    End Class

    ''' <summary>
    ''' FieldValue is the lookup key within a field; OrderSeq fills the ORDER_SEQ column.
    ''' </summary>
    <Serializable()> _
    Public Class XlatItem
        Public FieldName As String
        Public FieldValue As String
        Public OrderSeq As Integer
    End Class

End Namespace
