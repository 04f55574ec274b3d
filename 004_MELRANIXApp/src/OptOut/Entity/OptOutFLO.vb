Imports Infrastructure.Data

Namespace OptOut.Entity
  ''' <summary>
  ''' Text layout of an opt-out list file: one EMAIL column, the header row first.
  ''' </summary>
  <Serializable()> _
  Public Class OptOutFLO
    Inherits UnicodeFileLayoutObject
    Public Sub New()
      m_TextIdentifier = Nothing
      m_NumericIdentifier = Nothing
      m_DateFormat = "dd-MMM-yyyy"
      m_DateIdentifier = Nothing

      AddFileField(New RecordFieldObject("EMAIL", GenericDataType.GDType.GDText))
    End Sub
  End Class
End Namespace
