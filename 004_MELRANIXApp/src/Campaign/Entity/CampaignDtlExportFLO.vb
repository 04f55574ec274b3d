' Defines the field layout for a Unicode text export of campaign detail rows: SUBSCRIBE,
' DEAD_EMAIL, EMAIL, USER_NAME, then CUSTOM_1 to CUSTOM_30, 34 fields in all, each typed as text.
' The constructor is the only member: it clears three identifier settings, sets a date format and
' adds the fields one after another through AddFileField. The matching Excel export layout has a
' STATUS field after DEAD_EMAIL that this one does not, although CampaignDtlExportRO carries
' FLD_STATUS.
Imports Infrastructure.Data

Namespace Campaign.Entity
#Region " File Line Object for File ""CampaignDtl Export"" "

  <Serializable()> _
  Public Class CampaignDtlExportFLO
    Inherits UnicodeFileLayoutObject
#Region "Constructor"
    Public Sub New()
      ' The text, numeric and date identifiers are all set to Nothing; the same three assignments
      ' open every layout constructor in this folder.
      m_TextIdentifier = Nothing
      m_NumericIdentifier = Nothing
      ' The pattern is a two-digit day, the abbreviated month name and a four-digit year; no field
      ' below is declared with a date type, so every column of this layout is text.
      m_DateFormat = "dd-MMM-yyyy"
      m_DateIdentifier = Nothing

      ' SUBSCRIBE and DEAD_EMAIL come before EMAIL here, while the import layouts begin at EMAIL;
      ' from EMAIL onward the names match the import layout.
      AddFileField(New RecordFieldObject("SUBSCRIBE", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("DEAD_EMAIL", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("EMAIL", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("USER_NAME", GenericDataType.GDType.GDText))
      ' CUSTOM_1 through CUSTOM_30 use the same uppercase spelling as the FN_CUSTOM_ constants in
      ' CampaignDtlImportRO.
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
      ' The record classes also stop at FLD_CUSTOM_30, so a field added after this one would have
      ' no member of the same number.
      AddFileField(New RecordFieldObject("CUSTOM_30", GenericDataType.GDType.GDText))
    End Sub

#End Region
  End Class
#End Region
End Namespace
