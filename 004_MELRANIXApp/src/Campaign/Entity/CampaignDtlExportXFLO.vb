' Defines the Excel layout for exporting campaign detail rows: 35 text fields, SUBSCRIBE,
' DEAD_EMAIL, STATUS, EMAIL, USER_NAME and CUSTOM_1 to CUSTOM_30, added one by one in the
' constructor through AddFileField. It inherits from Common.Data.ExcelFileLayoutObject rather than
' the UnicodeFileLayoutObject used by CampaignDtlExportFLO. It differs from that text layout only
' by the STATUS field, which matches FLD_STATUS on CampaignDtlExportRO.
Imports Infrastructure.Data


Namespace Campaign.Entity
#Region " Excel File Layout Object for File ""CampaignDtl Export"" "

  <Serializable()> _
  Public Class CampaignDtlExportXFLO
    Inherits Common.Data.ExcelFileLayoutObject
#Region "Constructor"
    Public Sub New()
      ' The identifiers for text, numeric and date values are cleared before any field is added,
      ' as in the text export layout.
      m_TextIdentifier = Nothing
      m_NumericIdentifier = Nothing
      ' dd-MMM-yyyy means a two-digit day, the culture's abbreviated month name and a four-digit
      ' year; every field below is GDText, so none is declared as a date.
      m_DateFormat = "dd-MMM-yyyy"
      m_DateIdentifier = Nothing

      ' The first three fields are the export-only columns; their names match FN_SUBSCRIBE,
      ' FN_DEAD_EMAIL and FN_STATUS on CampaignDtlExportRO except for case, since those constants
      ' are lowercase.
      AddFileField(New RecordFieldObject("SUBSCRIBE", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("DEAD_EMAIL", GenericDataType.GDType.GDText))
      ' Because STATUS sits third, EMAIL is the fourth field in this layout, one position later
      ' than in the text export.
      AddFileField(New RecordFieldObject("STATUS", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("EMAIL", GenericDataType.GDType.GDText))
      AddFileField(New RecordFieldObject("USER_NAME", GenericDataType.GDType.GDText))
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
      ' The thirtieth custom field closes the layout: 5 named fields plus 30 custom fields, 35 in
      ' all.
      AddFileField(New RecordFieldObject("CUSTOM_30", GenericDataType.GDType.GDText))
    End Sub

#End Region
  End Class
#End Region
End Namespace
