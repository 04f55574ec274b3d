Option Strict Off
Option Explicit On 
Imports System.Text
Namespace Data.Sql

''' <summary>
''' Turns RecordObject contents and condition objects into SQL text, formatting literals for the
''' vendor in DBVendor. The condition classes call back into the same instance through
''' ToSqlText(Me), so a statement and all its conditions share one vendor's date syntax.
''' </summary>
Public Class SqlBuilder
    ''' <summary>
    ''' Chooses the date literal syntax, the current-date function and the upper-case function.
    ''' Every constructor sets it.
    ''' </summary>
    Public DBVendor As Infrastructure.Data.DBVendor

    ''' <summary>
    ''' Built with the parameterless constructor, so the shared ToSQLDate always formats for the
    ''' vendor returned by DataUtility.GetDefaultDBVendor, whatever vendor a caller's own instance
    ''' uses.
    ''' </summary>
    Protected Shared m_SqlBuilder As New SqlBuilder()    ' Used as all common apis' this pointer
    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a quoted SQL literal, e.g. it's becomes
    ''' it''s. Nothing becomes an empty string rather than an error.
    ''' </summary>
    Protected Friend Shared Function CheckText(ByVal data As String) As String
        If IsNothing(data) Then Return String.Empty
        Return data.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Nothing yields '' (an empty literal), not NULL; only CreateValueExpr turns Nothing into
    ''' NULL.
    ''' </summary>
    Public Shared Function ToTextExpr(ByVal data As String) As String
        Return "'" & CheckText(data) & "'"
    End Function
    ''' <summary>
    ''' Gives a prefix pattern for a LIKE match: ab becomes 'AB%'. The text is escaped before it is
    ''' upper-cased, and upper-casing leaves the doubled quotes unchanged.
    ''' </summary>
    Public Shared Function ToTextLikeLExpr(ByVal data As String) As String
        Return "'" & CheckText(data).ToUpper & "%'"
    End Function
    ' Output a numeric expr
    Public Shared Function ToNumericExpr(ByVal data As Object) As String
        ' Nothing is the only input mapped to NULL; any other value is passed through the String
        ' conversion and written unquoted.
        If (data Is Nothing) Then
            Return "NULL"
        End If
        Return CType(data, String)
    End Function
    ''' <summary>
    ''' The value must convert to Double; it is rounded by MathUtility.RoundDouble to the given
    ''' digits before ToString.
    ''' </summary>
    Public Shared Function ToNumericExpr(ByVal data As Object, ByVal digits As Integer) As String
        If (IsNothing(data)) Then
            Return "NULL"
        End If
        Return MathUtility.RoundDouble(CType(data, Double), digits).ToString
    End Function
    ''' <summary>
    ''' Shared route to ToDateExpr through m_SqlBuilder, so its vendor is the default one.
    ''' </summary>
    Public Shared Function ToSQLDate(ByVal data As Object) As String
        Return m_SqlBuilder.ToDateExpr(data)
    End Function
    Public Sub New()
        ' The vendor comes from DataUtility.GetDefaultDBVendor, as for m_SqlBuilder.
        DBVendor = DataUtility.GetDefaultDBVendor()
    End Sub
    Public Sub New(ByVal vendor As String)
        ' The vendor name is turned into a DBVendor value by DataUtility.ToVendor.
        DBVendor = DataUtility.ToVendor(vendor)
    End Sub
    Public Sub New(ByVal vendor As DBVendor)
        DBVendor = vendor
    End Sub

    '''<summary>
    ''' <para>Create a comma delimited string list of column list.</para>
    ''' </summary>
    ''' <param name="nameList">A string array containing the names of columns that form the list</param>
    ''' <returns>Comma delimited collated list of items in the string array parameter.</returns>
    ''' <remarks>This function accepts a string array of items to be combined into a comma delimited string.</remarks>
    Public Function CreateNameList(ByVal nameList() As String) As String
        ' Names are joined with commas and no spaces: {"id","name"} gives id,name.
        Return String.Join(",", nameList)
    End Function

    ''' <summary>
    ''' <para>Create a comma delimited string list of column name list with a prefix.</para>
    ''' <para>Table aliasing definitely must be done.</para>
    ''' </summary>
    ''' <param name="nameList">A string array containing the names of columns that form the list</param>
    ''' <param name="tableAlias">Default table alias (prefix)</param>
    ''' <returns>Comma delimited collated list of items in the string array parameter.</returns>
    ''' <remarks>This function is an overload of the CreateNameList() function that accepts a string array and
    ''' a table name alias (prefix).</remarks>
    Public Function CreateNameList(ByVal nameList() As String, _
                                   ByVal tableAlias As String) As String
        ' Only a non-empty alias adds prefixes; Nothing or an empty string falls back to the plain
        ' list. With alias t, {"id","name"} gives t.id,t.name.
        If (Not (tableAlias Is Nothing)) AndAlso (tableAlias.Length > 0) Then
            Dim returnList As ArrayList = New ArrayList
            Dim i As Integer
            For i = 0 To nameList.Length - 1
                returnList.Add(tableAlias & "." & nameList(i))
            Next
            Return String.Join(",", CType(returnList.ToArray(GetType(String)), String()))
        Else
            Return CreateNameList(nameList)
        End If
    End Function

    'condition: only values
    'condition: types of "valueList" Array elements 
    Public Function CreateValueList(ByVal valueList() As Object) As String
        ' Each element passes through CreateValueExpr, so its runtime type decides quoting. A
        ' comma goes in only before the second and later items. {1, "x", Nothing} gives
        ' 1,'x',NULL, and an empty array gives an empty string.
        Dim returnList As New StringBuilder
        Dim i As Integer
        For i = 0 To valueList.Length - 1
            If returnList.Length = 0 Then
                returnList.Append(CreateValueExpr(valueList(i)))
            Else
                returnList.Append(",")
                returnList.Append(CreateValueExpr(valueList(i)))
            End If
        Next
        Return returnList.ToString
    End Function

    Public Function CreateValueList(ByVal valueList As System.Collections.ArrayList) As String
        ' ToArray returns Object(), which routes to the array overload. CreateValueExpr reaches
        ' this overload late-bound when it passes an ArrayList as Object.
        Return CreateValueList(valueList.ToArray)
    End Function

    Public Function CreateNameValuePair(ByVal name As String, ByVal value As Object) As String
        ' Equality is the default operator.
        Return CreateNameValuePair(name, value, SqlElement.SqlOperator.OPREquals)
    End Function

    Public Function CreateNameValuePair(ByVal name As String, ByVal value As Object, ByVal opr As SqlElement.SqlOperator) As String
        ' The value is formatted as a literal, not emitted raw.
        Return CreateNameValuePair(name, value, opr, False)
    End Function

    Public Function CreateNameValuePair(ByVal name As String, ByVal value As Object, _
                                        ByVal opr As SqlElement.SqlOperator, ByVal valueIsPsudo As Boolean) As String
        ' Builds name, operator and value with single spaces. ("age", 5, OPRGreaterThan) gives age
        ' > 5. ("x", anything, OPRIsNull) gives x IS NULL, because the null tests take no value.
        ' For OPRIn, an ArrayList value gives id IN (1,2).
        Dim sb As New StringBuilder
        sb.Append(name)
        sb.Append(" ")
        sb.Append(Me.ToOprText(opr))
        If (opr <> SqlElement.SqlOperator.OPRIsNotNull) _
            And (opr <> SqlElement.SqlOperator.OPRIsNull) Then
            ' When valueIsPsudo is True the value is appended as it stands, such as a column
            ' reference like a.ID. Otherwise it is quoted and formatted as a literal.
            If valueIsPsudo Then
                sb.Append(" ")
                sb.Append(value)
            Else
                sb.Append(" ")
                sb.Append(CreateValueExpr(value))
            End If
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Produces the comma-separated col = value list used as the SET part of UPDATE. It relies on
    ''' DataFieldNames and DataFieldValues having the same length and order. A Nothing value is
    ''' written as col = NULL, not skipped.
    ''' </summary>
    Public Function CreateNameValuePairs(ByVal recordObj As RecordObject) As String

        Dim nameList() As String
        Dim valueList() As Object
        nameList = recordObj.DataFieldNames
        valueList = recordObj.DataFieldValues
        Dim returnList As New StringBuilder
        Dim i As Integer
        For i = 0 To nameList.Length - 1
            If returnList.Length = 0 Then
                returnList.Append(CreateNameValuePair(nameList(i), valueList(i)))
            Else
                returnList.Append(",")
                returnList.Append(CreateNameValuePair(nameList(i), valueList(i)))
            End If
        Next
        Return returnList.ToString
    End Function

    ''' <summary>
    ''' The order of tests matters. Nothing must be checked before GetType is called, and an
    ''' ArrayList becomes a parenthesised list before type classification. Any type that
    ''' GenericDataType does not class as date, date-time or number is converted to String and
    ''' quoted as text.
    ''' </summary>
    Public Function CreateValueExpr(ByVal value As Object) As String
        If (value Is Nothing) Then
            Return "NULL"
        End If

        If (GetType(ArrayList).IsInstanceOfType(value)) Then
            ' The parentheses make the list usable directly after IN or NOT IN.
            Return "(" & Me.CreateValueList(value) & ")"
        End If


        Dim gdt As GenericDataType.GDType = GenericDataType.ToGenericDataType(value.GetType)

        If (gdt = GenericDataType.GDType.GDTDate) Then
            Return ToDateExpr(value)
        ElseIf (gdt = GenericDataType.GDType.GDTDateTime) Then
            Return Me.ToDateTimeExpr(value)
        ElseIf (gdt = GenericDataType.GDType.GDTNumber) Then
            Return ToNumericExpr(value)
        Else
            Return ToTextExpr(CType(value, String))
        End If
    End Function

    Public Function CreateSelectStatement(ByVal recordObj As RecordObject) As String
        ' No alias and no extra FROM tables are used.
        Return CreateSelectStatement(recordObj, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' With alias t and moreFrom x y, the result is SELECT t.a,t.b FROM tbl t , x y. With both
    ''' Nothing, it is SELECT a,b FROM tbl followed by trailing spaces, because String.Format writes
    ''' Nothing as empty.
    ''' </summary>
    Public Function CreateSelectStatement(ByVal recordObj As RecordObject, _
                                          ByVal tableAlias As String, ByVal moreFrom As String) As String
        Dim strFromAppendix As String
        If (moreFrom Is Nothing) Then
            strFromAppendix = String.Empty
        Else
            ' The leading comma adds moreFrom to the FROM list as further tables.
            strFromAppendix = (", " & moreFrom)
        End If
        Dim strAlias As String
        If (tableAlias Is Nothing) Then
            strAlias = String.Empty
        Else
            strAlias = tableAlias
        End If
        Dim sqlText As String = "SELECT {0} FROM {1} {2} {3}"
        Dim nameListText As String
        If (strAlias.Length = 0) Then
            nameListText = Me.CreateNameList(recordObj.DataFieldNames)
        Else
            nameListText = Me.CreateNameList(recordObj.DataFieldNames, strAlias)
        End If
        Dim argList() As Object = New Object() {nameListText, recordObj.TableName, tableAlias, strFromAppendix}
        sqlText = String.Format(sqlText, argList)
        Return sqlText
    End Function

    ''' <summary>
    ''' Counts rows whose primary-key columns equal the record's current key values, joined with
    ''' AND. A key whose value is Nothing adds no condition, since SqlCondition.ToSqlText returns
    ''' Nothing for it.
    ''' </summary>
    Public Function CreateCountByKeysStatement(ByVal recordObj As RecordObject) As String
        Dim sqlText As String
        Dim condGrp As SqlConditionGroup
        Dim sqlCond As SqlCondition
        Dim pkNames() As String
        Dim i As Integer

        sqlText = "SELECT COUNT(1) FROM " & recordObj.TableName
        condGrp = New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
        pkNames = recordObj.PrimaryKeyNames
        For i = 0 To pkNames.Length - 1
            sqlCond = New SqlCondition(pkNames(i), SqlElement.SqlOperator.OPREquals, _
                                       recordObj(pkNames(i)))
            condGrp.AddCondition(sqlCond)
        Next
        sqlText = sqlText & " WHERE " & condGrp.ToSqlText(Me)
        Return sqlText
    End Function

    ''' <summary>
    ''' Takes the full SELECT from CreateSelectStatement and appends the same key-equality WHERE
    ''' used by CreateCountByKeysStatement.
    ''' </summary>
    Public Function CreateSelectByKeysStatement(ByVal recordObj As RecordObject) As String
        Dim sqlText As String
        Dim condGrp As SqlConditionGroup
        Dim sqlCond As SqlCondition
        Dim pkNames() As String
        Dim i As Integer

        sqlText = Me.CreateSelectStatement(recordObj)
        condGrp = New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
        pkNames = recordObj.PrimaryKeyNames
        For i = 0 To pkNames.Length - 1
            sqlCond = New SqlCondition(pkNames(i), SqlElement.SqlOperator.OPREquals, _
                                       recordObj(pkNames(i)))
            condGrp.AddCondition(sqlCond)
        Next
        sqlText = sqlText & " WHERE " & condGrp.ToSqlText(Me)
        Return sqlText
    End Function

    ''' <summary>
    ''' Only fields with a value are inserted; columns left out take whatever the database supplies
    ''' for them.
    ''' </summary>
    Public Function CreateInsertStatement(ByVal recordObj As RecordObject) As String
        Dim sqlText As String
        Dim valueList() As Object
        Dim nameList() As String
        Dim nameListText, valueListText As String
        Dim i As Integer

        Dim arrNames As New ArrayList
        Dim arrValues As New ArrayList

        sqlText = "INSERT INTO {0} ({1}) VALUES ({2})"

        valueList = recordObj.DataFieldValues
        nameList = recordObj.DataFieldNames

        For i = 0 To valueList.Length - 1
            ' Names and values are added together so the two lists stay aligned. Names {a,b,c}
            ' with values {1,Nothing,"x"} give INSERT INTO t (a,c) VALUES (1,'x').
            If valueList(i) Is Nothing Then Continue For
            arrNames.Add(nameList(i))
            arrValues.Add(valueList(i))
        Next
        nameListText = Me.CreateNameList(CType(arrNames.ToArray(GetType(String)), String()))
        valueListText = Me.CreateValueList(arrValues.ToArray)

        Dim argList() As Object = New Object() {recordObj.TableName, nameListText, valueListText}
        sqlText = String.Format(sqlText, argList)
        Return sqlText
    End Function

    ' Generate an update statement based on the record object.
    ' Attention: the expression of data field will be generated,
    ' means if you only want to update some of the data files,
    ' you must assign DEFAULT values to those you do not intent to
    ' assign (more or less).
    Public Function CreateUpdateStatement(ByVal recordObj As RecordObject) As String
        Dim sqlText As String
        Dim condGrp As SqlConditionGroup
        Dim sqlCond As SqlCondition
        Dim pkNames() As String
        Dim i As Integer
        Dim argList() As Object

        Dim blnConcurrentRecObject As Boolean = GetType(Infrastructure.Data.ConcurrentRecordObject).IsInstanceOfType(recordObj)

        sqlText = "UPDATE {0} SET {1} WHERE {2}"
        condGrp = New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
        pkNames = recordObj.PrimaryKeyNames
        For i = 0 To pkNames.Length - 1
            ' When KeyModified is set, the row is located by the backed-up key values while SET
            ' writes the new ones, so a key change can still find the old row. IIf evaluates both
            ' branches, so BackupKeyValue is called either way.
            sqlCond = New SqlCondition(pkNames(i), SqlElement.SqlOperator.OPREquals, _
                      IIf(recordObj.KeyModified, recordObj.BackupKeyValue(pkNames(i)), recordObj(pkNames(i))))
            condGrp.AddCondition(sqlCond)
        Next
        argList = New Object() {recordObj.TableName, _
                                Me.CreateNameValuePairs(recordObj), _
                                condGrp.ToSqlText(Me)}
        sqlText = String.Format(sqlText, argList)
        Return sqlText
    End Function

    ''' <summary>
    ''' Matches rows by primary-key equality using the record's current key values.
    ''' </summary>
    Public Function CreateDeleteStatement(ByVal recordObj As RecordObject) As String
        Dim sqlText As String
        Dim condGrp As SqlConditionGroup
        Dim sqlCond As SqlCondition
        Dim pkNames() As String
        Dim i As Integer
        Const blnConcurrentRecObject As Boolean = False
        'the concurrent record delete does not work yet
        sqlText = "DELETE FROM {0} {1}"
        Dim condition As String
        condGrp = New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
        pkNames = recordObj.PrimaryKeyNames
        For i = 0 To pkNames.Length - 1
            sqlCond = New SqlCondition(pkNames(i), SqlElement.SqlOperator.OPREquals, _
                                       recordObj(pkNames(i)))
            condGrp.AddCondition(sqlCond)
        Next
        If blnConcurrentRecObject Then
            Dim ccRecObj As ConcurrentRecordObject = CType(recordObj, ConcurrentRecordObject)
            sqlCond = New SqlCondition("last_modify_dttm", SqlElement.SqlOperator.OPREquals, ccRecObj.OriginalLastUpdateDTTM)
            condGrp.AddCondition(sqlCond)
        End If

        condition = condGrp.ToSqlText(Me)
        ' In VB, a string compared with Nothing is compared with an empty string, so the where
        ' keyword is added only when the group produced text.
        If condition <> Nothing And String.Compare(condition, "") <> 0 Then condition = " where " & condition
        Dim argList() As Object = New Object() {recordObj.TableName, condition}
        sqlText = String.Format(sqlText, argList)

        Return sqlText
    End Function

    ''' <summary>
    ''' The table name comes from the parameter, not from recordObj, while the conditions use
    ''' recordObj's primary-key names and values.
    ''' </summary>
    Public Function CreateDeleteAllStatement(ByVal recordObj As RecordObject, _
                                             ByVal tableName As String) As String
        Dim sqlText As String
        Dim condGrp As SqlConditionGroup
        Dim sqlCond As SqlCondition
        Dim pkNames() As String
        Dim i As Integer
        Dim argList() As Object
        Const blnConcurrentRecObject As Boolean = False
        sqlText = "DELETE FROM {0} WHERE {1}"
        condGrp = New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
        pkNames = recordObj.PrimaryKeyNames
        For i = 0 To pkNames.Length - 1
            sqlCond = New SqlCondition(pkNames(i), SqlElement.SqlOperator.OPREquals, _
                                       recordObj(pkNames(i)))
            condGrp.AddCondition(sqlCond)
        Next
        argList = New Object() {tableName, _
                                condGrp.ToSqlText(Me)}
        sqlText = String.Format(sqlText, argList)
        Return sqlText
    End Function

    ''' <summary>
    ''' DirectCast needs the value to be a boxed Date. For MSSQL the result is a quoted
    ''' month-day-year string; for Access it is wrapped in #, Access's date literal delimiter. Other
    ''' vendors get the unquoted culture-dependent ToString.
    ''' </summary>
    Public Function ToDateExpr(ByVal value As Object) As String
        If (value Is Nothing) Then
            Return "NULL"
        End If

        Dim dt As Date = DirectCast(value, Date)
        Select Case DBVendor
            Case Infrastructure.Data.DBVendor.Oracle
                Return String.Format("TO_DATE('{0}','dd-mm-yyyy hh24:mi:ss')", _
                                dt.ToString("dd-MMM-yyyy"))
            Case Infrastructure.Data.DBVendor.MSSQL
                Return "'" & dt.ToString("MM-dd-yyyy") & "'"
            Case Infrastructure.Data.DBVendor.Access
                Return "#" & dt.ToString("MM-dd-yyyy") & "#"
            Case Else
                Return dt.ToString
        End Select
    End Function

    ''' <summary>
    ''' Unlike ToDateExpr, CType converts any value that VB can turn into a Date, and the formats
    ''' add a 24-hour time part.
    ''' </summary>
    Public Function ToDateTimeExpr(ByVal value As Object) As String
        If (value Is Nothing) Then
            Return "NULL"
        End If

        Dim dt As Date = CType(value, Date)
        Select Case DBVendor
            Case Infrastructure.Data.DBVendor.Oracle
                Return String.Format("TO_DATE('{0}','dd-mm-yyyy hh24:mi:ss')", _
                                dt.ToString("dd-MM-yyyy HH:mm:ss"))
            Case Infrastructure.Data.DBVendor.MSSQL
                Return "'" & dt.ToString("MM-dd-yyyy HH:mm:ss") & "'"
            Case Infrastructure.Data.DBVendor.Access
                Return "#" & dt.ToString("MM-dd-yyyy HH:mm:ss") & "#"
            Case Else
                Return dt.ToString
        End Select
    End Function

    Public Function ToOprText(ByVal opr As SqlElement.SqlOperator) As String
        ' Case Else covers OPREquals and any value not listed, so an unknown operator renders as
        ' =.
        Select Case opr
            Case SqlElement.SqlOperator.OPRGreaterEquals
                Return ">="
            Case SqlElement.SqlOperator.OPRGreaterThan
                Return ">"
            Case SqlElement.SqlOperator.OPRIn
                Return "IN"
            Case SqlElement.SqlOperator.OPRIsNotNull
                Return "IS NOT NULL"
            Case SqlElement.SqlOperator.OPRIsNull
                Return "IS NULL"
            Case SqlElement.SqlOperator.OPRLessEquals
                Return "<="
            Case SqlElement.SqlOperator.OPRLessThan
                Return "<"
            Case SqlElement.SqlOperator.OPRLike
                Return "LIKE"
            Case SqlElement.SqlOperator.OPRNotEquals
                Return "<>"
            Case SqlElement.SqlOperator.OPRNotIn
                Return "NOT IN"
            Case SqlElement.SqlOperator.OPRNotLike
                Return "NOT LIKE"
            Case Else
                Return "="
        End Select
    End Function

    Public Function ToRelText(ByVal rel As SqlElement.SqlRelationship) As String
        ' Any value other than RELOr renders as AND.
        Select Case rel
            Case SqlElement.SqlRelationship.RELOr
                Return "OR"
            Case Else
                Return "AND"
        End Select
    End Function

    Public Function ToBetweenClause(ByVal colName As String, ByRef lowerEnd As Object, ByRef upperEnd As Object) As String
        ' ("age", 18, 65) gives age BETWEEN 18 AND 65. Each bound is formatted by CreateValueExpr,
        ' so a Nothing bound becomes NULL.
        Return colName & " BETWEEN " & CreateValueExpr(lowerEnd) & " AND " & CreateValueExpr(upperEnd)
    End Function

    Public Function GetCurrentDate() As String
        ' Vendors other than Oracle and MSSQL get the text SQLBUILDER_NOT_RECOGNIZED.
        Select Case DBVendor
            Case Infrastructure.Data.DBVendor.Oracle
                Return "SYSDATE"
            Case Infrastructure.Data.DBVendor.MSSQL
                Return "GETDATE()"
            Case Else
                Return "SQLBUILDER_NOT_RECOGNIZED"
        End Select
    End Function
    Public Function ToUpperCase(ByVal expr As String) As String
        ' Access uses UCASE; every other vendor gets UPPER.
        Select Case Me.DBVendor
            Case Infrastructure.Data.DBVendor.Access
                Return "UCASE(" & expr & ")"
            Case Else 'most use upper
                Return "UPPER(" & expr & ")"
        End Select
    End Function
    Public Function ToLowerCase(ByVal expr As String) As String
        ' Every vendor gets LOWER.
        Select Case Me.DBVendor
            Case Else
                Return "LOWER(" & expr & ")"
        End Select
    End Function
    ''' <summary>
    ''' Builds an equality condition for every data field, not just the keys; fields whose value is
    ''' Nothing are dropped by SqlCondition. The values {a=1, b="x"} give (a = 1 AND b = 'x')
    ''' wrapped in spaces. The result is Nothing when no field has a value.
    ''' </summary>
    Public Function BuildWhereClause(ByVal recordObj As RecordObject, Optional ByVal tableAlias As String = Nothing) As String
        'If tableAlias is not nothing, then table alias and column name both need to be specified.
        Dim condGrp As New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
        ' Alias t gives the prefix t.; Nothing gives no prefix.
        Dim tablePrefix As String = IIf(Not IsNothing(tableAlias), _
                                        String.Concat(tableAlias, "."), _
                                        String.Empty)
        For Each colName As String In recordObj.DataFieldNames
            condGrp.AddCondition(New SqlCondition( _
                String.Concat(tablePrefix, colName), SqlElement.SqlOperator.OPREquals, recordObj.DataFieldValue(colName)))

        Next
        Return condGrp.ToSqlText(Me)
    End Function

    ''' <summary>
    ''' Builds a search filter. String fields become substring LIKE tests, other fields become exact
    ''' equality, and Nothing values are dropped. A Nothing recordObj leaves the group empty, so the
    ''' result is Nothing.
    ''' </summary>
    Public Function BuildSearchWhereClause(ByVal recordObj As RecordObject, Optional ByVal tableAlias As String = Nothing) As String
        'If tableAlias is not nothing, then table alias and column name both need to be specified.
        Dim condGrp As New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
        Dim tablePrefix As String = IIf(Not IsNothing(tableAlias), _
                                        String.Concat(tableAlias, "."), _
                                        String.Empty)
        If (Not recordObj Is Nothing) Then
            Dim valuesArray() As Object = recordObj.DataFieldValues
            Dim i As Integer
            For Each colName As String In recordObj.DataFieldNames()
                Dim value As Object = recordObj.DataFieldValue(colName)
                Dim gdt As GenericDataType.GDType
                If (value Is Nothing) Then
                    ' Nothing has no type to inspect, so it takes the non-string path, where
                    ' SqlCondition drops it.
                    gdt = GenericDataType.GDType.GDTObject
                Else
                    gdt = GenericDataType.ToGenericDataType(value.GetType)
                End If
                If (gdt = GenericDataType.GDType.GDTString) Then
                    ' The comp_cd column is matched exactly on every table except comp_mas, where
                    ' it is searched like any other string.
                    If colName.Equals("comp_cd") And (Not Formatter.ReplaceNullString(recordObj.TableName).Equals("comp_mas")) Then
                        condGrp.AddCondition(New SqlCondition( _
                                             colName, _
                                            SqlElement.SqlOperator.OPREquals, _
                                            recordObj.DataFieldValue(colName)))
                    Else
                        ' The value is wrapped in % on both sides for a contains-match, so ab
                        ' becomes %ab%. The column name is not given the table prefix here.
                        condGrp.AddCondition(New SqlLikeCondition( _
                                            colName, _
                                            "%" & value & "%", _
                                            False, True))
                    End If
                Else
                    ' Non-string columns get the prefix and an exact match.
                    condGrp.AddCondition(New SqlCondition( _
                        String.Concat(tablePrefix, colName), SqlElement.SqlOperator.OPREquals, recordObj.DataFieldValue(colName)))
                End If
            Next
        End If
        Return condGrp.ToSqlText(Me)
    End Function
End Class
End Namespace
