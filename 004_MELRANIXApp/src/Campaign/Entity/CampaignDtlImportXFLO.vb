' Defines the Excel layout for importing campaign detail rows, with the same 32 text fields as
' CampaignDtlImportFLO in the same order: EMAIL, USER_NAME, then CUSTOM_1 to CUSTOM_30. Only the
' base class differs, Common.Data.ExcelFileLayoutObject instead of UnicodeFileLayoutObject. A
' change to the field list here therefore needs the same change in the text layout to keep the two
' imports alike.
Imports Infrastructure.Data


Namespace Campaign.Entity
#Region " Excel File Layout Object for File ""CampaignDtl Import"" "

  <Serializable()> _
  Public Class CampaignDtlImportXFLO
    Inherits Common.Data.ExcelFileLayoutObject
#Region "Constructor"
    Public Sub New()
      ' The text, numeric and date identifiers are left as Nothing, set before the first
      ' AddFileField call.
      m_TextIdentifier = Nothing
      m_NumericIdentifier = Nothing
      ' The date pattern reads as day, abbreviated month and year, but no field added below uses a
      ' date type.
      m_DateFormat = "dd-MMM-yyyy"
      m_DateIdentifier = Nothing

      ' EMAIL is field one and USER_NAME field two; the export layouts place SUBSCRIBE and
      ' DEAD_EMAIL, and in the Excel export also STATUS, ahead of them.
      AddFileField(New RecordFieldObject("EMAIL", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("USER_NAME", GenericDataType.GDType.GDText))
      ' The custom fields run from CUSTOM_1 to CUSTOM_30, each GDText, making up 30 of the 32
      ' fields.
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
      ' The list ends at CUSTOM_30, the same upper bound as FLD_CUSTOM_30 on CampaignDtlImportRO.
      AddFileField(New RecordFieldObject("CUSTOM_30", GenericDataType.GDType.GDText))
    End Sub

#End Region
  End Class
#End Region
End Namespace
