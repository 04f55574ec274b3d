Imports Infrastructure.Data

Namespace OptOut.Entity
  ''' <summary>
  ''' Excel (and CSV through ADOConnectionDao) counterpart of OptOutFLO: one EMAIL column.
  ''' </summary>
  <Serializable()> _
  Public Class OptOutXFLO
    Inherits Common.Data.ExcelFileLayoutObject
    Public Sub New()
      m_TextIdentifier = Nothing
      m_NumericIdentifier = Nothing
      m_DateFormat = "dd-MMM-yyyy"
      m_DateIdentifier = Nothing

      AddFileField(New RecordFieldObject("EMAIL", GenericDataType.GDType.GDText))
    End Sub
  End Class
End Namespace
