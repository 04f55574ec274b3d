' Data access for company master records: search overloads that default the sort to the company
' code, and a pre-delete check that a company code is not used by other tables. Every search goes
' through the base class SearchDataTable, and a False result from it becomes Nothing rather than
' an empty table, so callers must test for Nothing. CheckDelete runs its own SQL on the base
' connection.
Imports System.Text
Imports MELRANIX.App.Main.Entity

Namespace Main.Dao

	Public Class MainDao
		Inherits Infrastructure.Db.RecordDao

		Public Function SearchByField(ByVal sKeyValues As MainRO) As DataTable
			Dim orderBy As String = MainRO.FN_COMP_CD
			Return SearchByField(sKeyValues, orderBy)
		End Function

		Public Function SearchByField(ByVal sKeyValues As MainRO, ByVal orderBy As String) As DataTable
			Dim result As New DataTable
			If Not SearchDataTable(result, sKeyValues, orderBy) Then
				Return Nothing
			End If
			Return result
		End Function

		''' <summary>
		''' fromIndex and maxRecords are passed unchanged to SearchDataTable for paged reads, with
		''' the same Nothing-on-failure rule.
		''' </summary>
		Public Function SearchByField(ByVal sKeyValues As MainRO, ByVal orderBy As String, ByVal fromIndex As Integer, ByVal maxRecords As Integer) As DataTable
			Dim result As New DataTable
			If Not SearchDataTable(result, sKeyValues, orderBy, fromIndex, maxRecords) Then
				Return Nothing
			End If
			Return result
		End Function

		''' <summary>
		''' Returns True only when no row in any of the six referencing tables carries this company
		''' code. The checks run in a fixed order and stop at the first table that has a match.
		''' isReferenced is set once a reference is found, and the result is its negation.
		''' </summary>
		Public Function CheckDelete(ByVal record As MainRO) As Boolean
			Dim isReferenced As Boolean = False
			Dim sql As StringBuilder
			Dim dt As DataTable
			' Opens the base connection so m_dbConn is ready for the queries below.
			Me.InitDbConn()

			'customer sales
			If isReferenced = False Then
				sql = New StringBuilder
				sql.Append("select * from cust_mas")
				' The company code is placed into the SQL text through SqlBuilder.ToTextExpr
				' rather than as a parameter; every block uses the same where clause on comp_cd.
				sql.Append(" where comp_cd = " & Infrastructure.Data.Sql.SqlBuilder.ToTextExpr(record.FLD_COMP_CD))

				dt = m_dbConn.GetDataTable(sql.ToString)
				' Only the row count matters here; whole rows are fetched just to test for a
				' match.
				If dt.Rows.Count > 0 Then
					isReferenced = True
				Else
					isReferenced = False
				End If
			End If

			'certificate origin
			If isReferenced = False Then
				sql = New StringBuilder
				sql.Append("select * from cert_of_origin")
				sql.Append(" where comp_cd = " & Infrastructure.Data.Sql.SqlBuilder.ToTextExpr(record.FLD_COMP_CD))

				dt = m_dbConn.GetDataTable(sql.ToString)
				If dt.Rows.Count > 0 Then
					isReferenced = True
				Else
					isReferenced = False
				End If
			End If

			'ExportFormA
			If isReferenced = False Then
				sql = New StringBuilder
				sql.Append("select * from export_form_a")
				sql.Append(" where comp_cd = " & Infrastructure.Data.Sql.SqlBuilder.ToTextExpr(record.FLD_COMP_CD))

				dt = m_dbConn.GetDataTable(sql.ToString)
				If dt.Rows.Count > 0 Then
					isReferenced = True
				Else
					isReferenced = False
				End If
			End If

			'ExportFormB
			If isReferenced = False Then
				sql = New StringBuilder
				sql.Append("select * from export_form_b")
				sql.Append(" where comp_cd = " & Infrastructure.Data.Sql.SqlBuilder.ToTextExpr(record.FLD_COMP_CD))

				dt = m_dbConn.GetDataTable(sql.ToString)
				If dt.Rows.Count > 0 Then
					isReferenced = True
				Else
					isReferenced = False
				End If
			End If

			'packing list
			If isReferenced = False Then
				sql = New StringBuilder
				sql.Append("select * from packing_list_hdr")
				sql.Append(" where comp_cd = " & Infrastructure.Data.Sql.SqlBuilder.ToTextExpr(record.FLD_COMP_CD))

				dt = m_dbConn.GetDataTable(sql.ToString)
				If dt.Rows.Count > 0 Then
					isReferenced = True
				Else
					isReferenced = False
				End If
			End If

			'invoice
			If isReferenced = False Then
				sql = New StringBuilder
				sql.Append("select * from invoice_hdr")
				sql.Append(" where comp_cd = " & Infrastructure.Data.Sql.SqlBuilder.ToTextExpr(record.FLD_COMP_CD))

				dt = m_dbConn.GetDataTable(sql.ToString)
				If dt.Rows.Count > 0 Then
					isReferenced = True
				Else
					isReferenced = False
				End If
			End If

			' A new referencing table needs its own block with the same isReferenced guard before
			' this line, or deletion will be allowed despite those references.
			Return Not isReferenced
		End Function

	End Class
End Namespace
