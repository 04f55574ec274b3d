Namespace Data.Sql

''' <summary>
''' Renders correlated subqueries that keep only the row with the highest EFFDT and/or EFFSEQ among
''' rows sharing the other primary-key values.
''' </summary>
Public Class SqlEffDtCondition
    Inherits SqlElement

    Protected m_RecordObj As RecordObject
    Protected m_EffDtName As String = "EFFDT"
    Protected m_EffSeqName As String = "EFFSEQ"
    Protected m_EffDtNeeded As Boolean = False
    Protected m_EffSeqNeeded As Boolean = False
    ''' <summary>
    ''' Keys other than EFFSEQ; the EFFSEQ subquery therefore also matches on EFFDT.
    ''' </summary>
    Protected m_EffSeqKeys As New ArrayList
    ''' <summary>
    ''' Keys other than EFFDT and EFFSEQ, used to correlate the EFFDT subquery.
    ''' </summary>
    Protected m_EffDtKeys As New ArrayList
    Protected m_TableAlias As String
    Protected m_TableSubqueryAlias As String

    Public Enum EffDtType As Byte
        AbsoluteLatest
        LatestEffDt
        LatestEffSeq
    End Enum

    Public Sub New(ByVal rec As RecordObject, ByVal type As EffDtType, ByVal tableAlias As String)
        MyBase.New()
        m_RecordObj = rec
        m_TableAlias = tableAlias
        ' Alias a gives a1 for the inner table, so inner and outer column references differ.
        m_TableSubqueryAlias = tableAlias & "1"
        Dim pkNames() As String = rec.PrimaryKeyNames
        Dim i As Integer
        Dim effDtIdx As Integer
        Dim effSeqIdx As Integer
        Select Case type
            Case EffDtType.AbsoluteLatest
                m_EffDtNeeded = True
                m_EffSeqNeeded = True
                ' Array.BinarySearch finds the name reliably only if PrimaryKeyNames is sorted. A
                ' negative result turns that subquery off, so a table without the column gets no
                ' condition for it.
                effDtIdx = Array.BinarySearch(pkNames, m_EffDtName)
                If (effDtIdx < 0) Then m_EffDtNeeded = False
                effSeqIdx = Array.BinarySearch(pkNames, m_EffSeqName)
                If (effSeqIdx < 0) Then m_EffSeqNeeded = False
            Case EffDtType.LatestEffDt
                m_EffDtNeeded = True
                m_EffSeqNeeded = False
                effDtIdx = Array.BinarySearch(pkNames, m_EffDtName)
                If (effDtIdx < 0) Then m_EffDtNeeded = False
            Case EffDtType.LatestEffSeq
                m_EffDtNeeded = False
                m_EffSeqNeeded = True
                effSeqIdx = Array.BinarySearch(pkNames, m_EffSeqName)
                If (effSeqIdx < 0) Then m_EffSeqNeeded = False
        End Select

        ' For keys {EFFDT, EFFSEQ, ID}, m_EffDtKeys becomes {ID} and m_EffSeqKeys becomes {EFFDT,
        ' ID}.
        For i = 0 To pkNames.Length - 1
            If (pkNames(i) <> m_EffDtName) And (pkNames(i) <> m_EffSeqName) Then m_EffDtKeys.Add(pkNames(i))
            If (pkNames(i) <> m_EffSeqName) Then m_EffSeqKeys.Add(pkNames(i))
        Next i
    End Sub

    Public Sub New(ByVal rec As RecordObject, ByVal tableAlias As String)
        ' Defaults to AbsoluteLatest, which tests both columns.
        Me.New(rec, EffDtType.AbsoluteLatest, tableAlias)
    End Sub

    ''' <summary>
    ''' With alias a, table T and keys {EFFDT, EFFSEQ, ID}, AbsoluteLatest gives a.EFFDT = (SELECT
    ''' MAX(EFFDT) FROM T a1 WHERE (a1.ID = a.ID) ) AND a.EFFSEQ = (SELECT MAX(EFFSEQ) FROM T a1
    ''' WHERE (a1.EFFDT = a.EFFDT AND a1.ID = a.ID) ). The line breaks are omitted from this
    ''' example.
    ''' </summary>
    Public Overrides Function ToSqlText(ByVal sb As SqlBuilder) As String
        Dim sqlText As String
        Dim condGrp As SqlConditionGroup
        Dim i As Integer
        If (m_EffDtNeeded Or m_EffSeqNeeded) Then
            sqlText = String.Empty
            Dim condStr As String
            If (m_EffDtNeeded) Then
                sqlText = sqlText & m_TableAlias & "." & m_EffDtName & " = (SELECT MAX(" & _
                    m_EffDtName & ")" & vbCrLf & "FROM " & _
                    m_RecordObj.TableName & " " & _
                    m_TableSubqueryAlias

                condGrp = New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
                For i = 0 To m_EffDtKeys.Count - 1
                    ' Passing True makes the right side the outer column reference rather than a
                    ' quoted literal.
                    condGrp.AddCondition(New SqlCondition(m_TableSubqueryAlias & "." & CStr(m_EffDtKeys(i)), _
                                         SqlElement.SqlOperator.OPREquals, _
                                         m_TableAlias & "." & CStr(m_EffDtKeys(i)), True))
                Next i
                condStr = condGrp.ToSqlText(sb)

                ' With no correlating keys, the subquery has no WHERE and takes the table-wide
                ' maximum.
                If (Not (condStr Is Nothing)) Then sqlText = sqlText & vbCrLf & "WHERE " & condStr
                sqlText = sqlText & ")"
            End If

            If (m_EffSeqNeeded) Then
                ' AND joins the EFFSEQ test to the EFFDT test when both are present.
                If (sqlText.Length > 0) Then sqlText = sqlText & " AND "
                sqlText = sqlText & m_TableAlias & "." & m_EffSeqName & " = (SELECT MAX(" & _
                   m_EffSeqName & ")" & vbCrLf & "FROM " & _
                   m_RecordObj.TableName & " " & _
                   m_TableSubqueryAlias

                condGrp = New SqlConditionGroup(SqlElement.SqlRelationship.RELAnd)
                For i = 0 To m_EffSeqKeys.Count - 1
                    condGrp.AddCondition(New SqlCondition(m_TableSubqueryAlias & "." & CStr(m_EffSeqKeys(i)), _
                                         SqlElement.SqlOperator.OPREquals, _
                                         m_TableAlias & "." & CStr(m_EffSeqKeys(i)), True))
                Next i
                condStr = condGrp.ToSqlText(sb)

                If (Not (condStr Is Nothing)) Then sqlText = sqlText & vbCrLf & "WHERE " & condStr
                sqlText = sqlText & ")"
            End If
        Else
            ' Nothing lets an enclosing SqlConditionGroup skip this element.
            Return Nothing
        End If
        Return sqlText
    End Function

End Class
End Namespace
