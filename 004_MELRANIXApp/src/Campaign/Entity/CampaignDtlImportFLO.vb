' Defines the Unicode text layout for importing campaign detail rows: EMAIL, USER_NAME and
' CUSTOM_1 to CUSTOM_30, 32 text fields added in that order by the constructor, the only member.
' CampaignDtlImportXFLO uses the same 32 names in the same order. They also form the tail of both
' export layouts, which put their extra fields in front.
Imports Infrastructure.Data

Namespace Campaign.Entity
#Region " File Line Object for File ""CampaignDtl Import"" "

  <Serializable()> _
  Public Class CampaignDtlImportFLO
    Inherits UnicodeFileLayoutObject
#Region "Constructor"
    Public Sub New()
      ' All three identifier settings start as Nothing, as in the other layouts in this folder.
      m_TextIdentifier = Nothing
      m_NumericIdentifier = Nothing
      ' This is the same dd-MMM-yyyy pattern as the export layouts; since every field is typed
      ' GDText, no column here is declared as a date.
      m_DateFormat = "dd-MMM-yyyy"
      m_DateIdentifier = Nothing

      ' EMAIL comes first; CampaignDtlImportRO names this column "email" in lowercase, while its
      ' custom columns keep the uppercase spelling used here.
      AddFileField(New RecordFieldObject("EMAIL", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("USER_NAME", GenericDataType.GDType.GDText))
      ' Thirty custom text fields follow, numbered 1 to 30 without gaps, matching by number the
      ' FLD_CUSTOM_1 to FLD_CUSTOM_30 members of the row class.
      AddFileField(New RecordFieldObject("CUSTOM_1", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_2", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_3", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_4", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_5", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_6", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_7", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_8", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_9", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_10", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_11", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_12", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_13", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_14", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_15", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_16", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_17", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_18", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_19", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_20", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_21", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_22", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_23", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_24", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_25", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_26", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_27", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_28", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("CUSTOM_29", GenericDataType.GDType.GDText))
      ' The field count ends at 32 here: 2 named fields plus 30 custom fields.
      AddFileField(New RecordFieldObject("CUSTOM_30", GenericDataType.GDType.GDText))
    End Sub

#End Region
  End Class
#End Region
End Namespace
