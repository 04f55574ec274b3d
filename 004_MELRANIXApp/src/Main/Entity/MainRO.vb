' Company master record mapped to the comp_mas table, with public FLD_ fields for values and FN_
' constants holding the column names; MainTO is a typed list of these records.
Namespace Main.Entity
	<Serializable()> _
	Public Class MainRO
		Inherits Infrastructure.Data.ConcurrentRecordObject

		Public FLD_COMP_CD As String
		Public FLD_COMP_NAME As String
		Public FLD_ADDRESS As String
		Public FLD_N_FISCAL_NO As String
		Public FLD_PHONE As String
		Public FLD_FAX As String
		Public FLD_ATTN As String
		Public FLD_EMAIL As String

		''' <summary>
		''' Column names used by the DAO, for example FN_COMP_CD as the default sort.
		''' </summary>
		Public Shared ReadOnly FN_COMP_CD As String = "comp_cd"
		Public Shared ReadOnly FN_COMP_NAME As String = "comp_name"
		Public Shared ReadOnly FN_N_FISCAL_NO As String = "n_fiscal_no"
		Public Shared ReadOnly FN_ADDRESS As String = "address"
		Public Shared ReadOnly FN_PHONE As String = "phone"
		Public Shared ReadOnly FN_FAX As String = "fax"
		Public Shared ReadOnly FN_ATTN As String = "attn"
		Public Shared ReadOnly FN_EMAIL As String = "email"

		Public Sub New()
			m_TableName = "comp_mas"
			' comp_cd becomes the primary key for key lookups.
			MyBase.SetPrimaryKey(FN_COMP_CD)
		End Sub

		''' <summary>
		''' Returns the base copy cast to MainRO, so callers need no cast of their own.
		''' </summary>
		Public Shadows ReadOnly Property Clone() As MainRO
			Get
				Return DirectCast(MyBase.Clone, MainRO)
			End Get
		End Property
	End Class
	<Serializable()> _
	Public Class MainTO
		Inherits Infrastructure.Data.TableObject

		Public Sub New()
			MyBase.New(GetType(MainRO))
		End Sub

		''' <summary>
		''' Default indexer, so a MainTO can be indexed directly to get a typed MainRO.
		''' </summary>
		Default Public Shadows ReadOnly Property Record(ByVal idx As Integer) As MainRO
			Get
				Return DirectCast(MyBase.Record(idx), MainRO)
			End Get
		End Property

		Public Shadows ReadOnly Property Cursor() As MainRO
			Get
				Return DirectCast(MyBase.Cursor, MainRO)
			End Get
		End Property
	End Class

End Namespace
