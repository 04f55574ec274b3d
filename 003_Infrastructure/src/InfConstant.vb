' Holds the application's fixed values as compile-time constants, grouped into regions: database
' and folder locations, service settings, names of configuration parameters, status and flag
' codes, toolbar and tab positions, dialog filters, mail-merge tokens, field lengths, registry
' value names, backup settings, query-string parameter names, mail options and encodings. The
' class has no methods and no state. VB substitutes Const members into calling code at compile
' time, so a changed value only takes effect in assemblies rebuilt against this one. Most codes
' are strings such as "0" and "1" rather than numbers or Booleans. The same string means different
' things in different groups, so a stored value only makes sense alongside the constant set it
' belongs to.
Imports System
Imports System.Configuration

Public Class InfConstant

#Region "Application Setting DB Connection Constant"
    'Application setting DB constants
    Public Const DB_DATASOURCE As String = "..\PR-MMM.dbm"
    ''' <summary>
    ''' This folder path has no trailing backslash, unlike the ..\ folders further down, so a
    ''' separator is needed before a file name is appended. Like every path here that starts with
    ''' ..\, it resolves against the process's current directory, not the executable's folder.
    ''' </summary>
    Public Const EXPLOG_DIR As String = "..\Log"
    Public Const DB_UID As String = ""
    Public Const DB_PWD As String = "YOUR_DB_PASSWORD"
#End Region

#Region "MELRANIX Window Service Constant"
    Public Const MELRANIX_WIN_SERVICE_NAME As String = "PR-MMM Service"
    Public Const MELRANIX_WIN_SERVICE_TIME_INTERVAL As Double = 300000
    Public Const MELRANIX_WIN_SERVICE_WAIT_TIME As Double = 60
    Public Const MELRANIX_TRAIL_SEND_LIMIT As Integer = 200
#End Region

    'Application common constant define in config file
#Region "Application Common System Parameters Constant"

    ''' <summary>
    ''' The PAR_ constants are key names under which settings are looked up, not the settings
    ''' themselves. Renaming a value here breaks the lookup unless the configuration source is
    ''' renamed to match.
    ''' </summary>
    Public Const PAR_SYS_SYSDATE_CONTROL As String = "SYS_SYSDATE_CONTROL"
    Public Const PAR_SYS_ASOFDATE_CONTROL As String = "SYS_ASOFDATE_CONTROL"
    Public Const PAR_SYS_NAME As String = "SYS_NAME"
    Public Const PAR_SYS_ENV_ID As String = "SYS_ENV_ID"
    Public Const PAR_DB_VENDOR As String = "DB_VENDOR"
    Public Const PAR_DB_PROVIDER As String = "DB_PROVIDER"
    Public Const PAR_DB_DATASOURCE As String = "DB_DATASOURCE"
    Public Const PAR_DB_INITIAL_CATALOG As String = "DB_INITIAL_CATALOG"
    Public Const PAR_DB_UID As String = "DB_UID"
    Public Const PAR_DB_PWD As String = "DB_PWD"
    Public Const PAR_REGISTRATION_LINK As String = "REGISTRATION_LINK"

    ''' <summary>
    ''' The key text can differ from the constant's name: this one is the key "DEBUG", so a search
    ''' for the key in configuration must use the value, not the name.
    ''' </summary>
    Public Const PAR_DEBUG_ENABLED As String = "DEBUG"
    Public Const PAR_LOG_EVENT_LOG_NAME As String = "LOG_EVENT_LOG_NAME"
    Public Const PAR_LOG_EVENT_LOG_SOURCE As String = "LOG_EVENT_LOG_SOURCE"
    Public Const PAR_LOG_TRACE_DIR As String = "LOG_TRACE_DIR"
    Public Const PAR_LOG_TRACE_ENABLED As String = "LOG_TRACE_ENABLED"
    Public Const PAR_LOG_EVENT_ENABLED As String = "LOG_EVENT_ENABLED"

    Public Const PAR_FMT_DATE As String = "FMT_DATE"
    Public Const PAR_FMT_TIME As String = "FMT_TIME"
    Public Const PAR_FMT_DATE_EDIT As String = "FMT_DATE_EDIT"
    Public Const PAR_FMT_NUMERIC As String = "FMT_NUMERIC"

    ''' <summary>
    ''' The words of this key run in reverse order to the constant name ("PATH_STMTLIB").
    ''' </summary>
    Public Const PAR_STMTLIB_PATH As String = "PATH_STMTLIB"
    Public Const PAR_CALLABLE_APPS_PATH As String = "PATH_CALLABLE_APPS"

    Public Const PAR_MAIL_SENDER_ADDR As String = "MAIL_SENDER_ADDR"
    Public Const PAR_MAIL_SMTP_SERVER As String = "MAIL_SMTP_SERVER"
    Public Const PAR_MAIL_MSG_ENCODING As String = "MAIL_MSG_ENCODING"
    Public Const PAR_MAIL_MSG_FORMAT As String = "MAIL_MSG_FORMAT"

#End Region

#Region "Application Common Group Parameters Constant"
    Public Const INF_LABEL_NAME As String = "InfLabel"
    Public Const LBL_MESSAGE_NOT_FOUND As String = "LBL_MESSAGE_NOT_FOUND"
#End Region

#Region "Application Common String Constant"
    Public Const RK_SOFTWARE As String = "SOFTWARE"
    Public Const STR_CHAR_COLON As String = ":"
    Public Const STR_CHAR_SPACE As String = " "
    Public Const STR_CHAR_SINGLE_QUOTE As String = "'"
    Public Const STR_CHAR_COMMA As String = ","
    Public Const STR_CHAR_DOT As String = "."
    Public Const STR_CHAR_SEMI_COLON As String = ";"
    ''' <summary>
    ''' These two are Char, while the other STR_CHAR_ members are one-character Strings. Code that
    ''' compares against a Char, such as the result of indexing into a String, needs the Char form.
    ''' </summary>
    Public Const STR_CHAR_TAB As Char = ControlChars.Tab
    Public Const STR_CHAR_TEXTIDENTIFIER As Char = """"

    ''' <summary>
    ''' Vendor codes are upper-case strings. An ordinary String equality check is case-sensitive, so
    ''' a lower-case vendor setting will not match any of them.
    ''' </summary>
    Public Const STR_DBVENDOR_DEFAULT As String = "DEFAULT"
    Public Const STR_DBVENDOR_ORACLE As String = "ORACLE"
    Public Const STR_DBVENDOR_MSSQL As String = "MSSQL"
    Public Const STR_DBVENDOR_DB2 As String = "DB2"
    Public Const STR_DBVENDOR_POSTGRESQL As String = "POSTGRESQL"
    Public Const STR_DBVENDOR_MYSQL As String = "MYSQL"
    Public Const STR_DBVENDOR_SYBASE As String = "SYBASE"
    Public Const STR_DBVENDOR_INFOMIX As String = "INFOMIX"
    Public Const STR_DBVENDOR_ACCESS As String = "ACCESS"

    Public Const STR_CALDCNTRL_APPL As String = "APPL"
    Public Const STR_CALDCNTRL_APPSERVER As String = "APPSERVER"
    Public Const STR_CALDCNTRL_DBSERVER As String = "DBSERVER"
    Public Const STR_COMP_DEFAULT As String = "COMP"

    'EMail status type
    Public Const STR_STATUS_NOTSENT As String = "1"
    ''' <summary>
    ''' Sent is "0" and not-sent is "1". This is the reverse of the true/false pairing used
    ''' elsewhere in this class, so comparisons should always go through these names.
    ''' </summary>
    Public Const STR_STATUS_SENT As String = "0"
    Public Const STR_STATUS_ERROR As String = "2"
    Public Const STR_STATUS_IGNORE As String = "3"

    'Subscribe status type
    Public Const STR_SUBSCRIBED_VALUE As String = "1"
    ''' <summary>
    ''' Subscribed is "1" and STR_SUBSCRIB_VALUE is "0". The two names differ only by their endings,
    ''' so it is easy to pick the wrong one.
    ''' </summary>
    Public Const STR_SUBSCRIB_VALUE As String = "0"

    Public Const STR_LIST_TYPE_HEADER As String = "0"
    Public Const STR_LIST_TYPE_CONTENT As String = "1"

    'Email Header Status type
    Public Const STR_DEAD_EMAIL As String = "1"
    ''' <summary>
    ''' Together with STR_DEAD_EMAIL above, this gives three states rather than a Boolean: dead "1",
    ''' not dead "0", undetermined "2".
    ''' </summary>
    Public Const STR_NOT_DEAD_EMAIL As String = "0"
    Public Const STR_UNDETERMINE As String = "2"
    Public Const STR_ACTION_CHANGE_VALUE As String = "1"
    Public Const STR_ACTION_UNCHANGE_VALUE As String = "0"

    'Group set up constant
    Public Const PAR_DEFAULT_EMAIL_FROM As String = "EMAIL_FROM"
    Public Const PAR_DEFAULT_EMAIL_TO As String = "EMAIL_TO"

    Public Const STR_MAIL_SMTP As String = "SMTP"


    'File ptah setup
    Public Const STR_OPT_OUT_EMAIL As String = "OptOutEmail"

    'Import Constant
    Public Const STR_IMPORT_OPTOUT As String = "ImportOptOut"

    'Export Constant
    Public Const STR_EXPORT_OPTOUT_TMPL As String = "ExportOptOutTemplate"
    Public Const STR_EXPORT_OPTOUT As String = "ExportOptOut"
    Public Const STR_EXPORT_TMPL As String = "ExportTemplate"

    'Email Send Setup
    Public Const DEFAULT_SEND_BCC_COUNT As Integer = 20
    ''' <summary>
    ''' This one is a Long, while its neighbours are Integer. Code that assigns it to an Integer
    ''' must narrow it.
    ''' </summary>
    Public Const DEFAULT_SEND_TIMER_INTERVAL As Long = 20
    Public Const DEFAULT_SEND_DELAY_INTERVAL As Integer = 2
    Public Const SEND_TO_COUNT As Integer = 1


    'File Extension
    Public Const STR_FILE_EXT_CSV As String = ".csv"
    Public Const STR_FILE_EXT_TXT As String = ".txt"
    Public Const STR_FILE_EXT_XLS As String = ".xls"

    'Program Add and Edit Delete Mode
    Public Const PRG_MODE_ADD As String = "Add"
    Public Const PRG_MODE_EDIT As String = "Edit"
    Public Const PRG_MODE_DELETE As String = "Delete"
    ''''' Constant used by BLL '''''''''''''''
    'Email message type
    Public Const STR_EMAIL_PLAIN As String = "0"
    Public Const STR_EMAIL_HTML As String = "1"

    'Send To Type
    Public Const STR_SEND_TYPE_BCC As String = "0"
    Public Const STR_SEND_TYPE_TO As String = "1"

    'Tool bar command button index
    Public Const TB_CMD_IDX_NEW As Integer = 0
    ''' <summary>
    ''' These values are positions in the toolbar's button collection. They skip 3–4, 7–8, 13–14 and
    ''' 18–19. Inserting or removing a button shifts every later position, so these numbers must
    ''' change with it.
    ''' </summary>
    Public Const TB_CMD_IDX_OPEN As Integer = 1
    Public Const TB_CMD_IDX_SAVE As Integer = 2
    Public Const TB_CMD_IDX_SEND As Integer = 5
    Public Const TB_CMD_IDX_SYN_MAIL_LIST_SUBSCRIPTION_STATUS As Integer = 6
    Public Const TB_CMD_IDX_IMPORT_MAIL_LIST As Integer = 9
    Public Const TB_CMD_IDX_EXPORT_MAIL_LIST As Integer = 10
    Public Const TB_CMD_IDX_EXPORT_MAIL_LIST_TEMPLATE As Integer = 11
    Public Const TB_CMD_IDX_RENAME_FORM As Integer = 12
    Public Const TB_CMD_IDX_CONFIGURATION As Integer = 15
    Public Const TB_CMD_IDX_BOUNCE_MANAGEMENT As Integer = 16
    Public Const TB_CMD_IDX_OPTOUTEMAILLIST As Integer = 17
    Public Const TB_CMD_IDX_RESIZE As Integer = 20

    ''' <summary>
    ''' Flags use two encodings: "Y"/"N" and "1"/"0". A stored flag can only be read correctly with
    ''' the pair it was written with.
    ''' </summary>
    Public Const STR_TRUE_STRING As String = "Y"
    Public Const STR_FALSE_STRING As String = "N"
    Public Const STR_TRUE_VALUE As String = "1"
    Public Const STR_FALSE_VALUE As String = "0"
    Public Const STR_IGNORE_OPT_OUT As String = "1"
    Public Const STR_INCLUDE_OPT_OUT As String = "0"

    'Tab Index Constant
    Public Const TAB_CMD_IDX_SMTP As Integer = 0
    ''' <summary>
    ''' Positions of tab pages. As with the toolbar indexes, they must follow the order of the
    ''' pages.
    ''' </summary>
    Public Const TAB_CMD_IDX_POP3 As Integer = 1
    Public Const TAB_CMD_IDX_OPTOUT As Integer = 2
#End Region

#Region "Dialog Filter Constant"
    ''' <summary>
    ''' These are in FileDialog.Filter format: a description, "|", then a pattern.
    ''' STR_DIALOG_ALL_TXT holds two such pairs, so it offers two choices in the dialog.
    ''' </summary>
    Public Const STR_DIALOG_CSV As String = "CSV File (*.csv)|*.csv"
    Public Const STR_DIALOG_ALL_TXT As String = "Text Files (*.txt)|*.txt|All Files|*.*"
    Public Const STR_DIALOG_XLS As String = "Excel File (*.xls)|*.xls"
    Public Const STR_DIALOG_ALL_FILE As String = "All Files|*.*"
#End Region

#Region "Mail Merge Constant"
    Public Const MAIL_MERGE_PREFIX As String = "[@"
    Public Const MAIL_MERGE_SUFFIX As String = "]"
    Public Const OPTOUT_MAILTO_PREFIX As String = "["
    Public Const OPTOUT_MAILTO_SUFFIX As String = "]"
    Public Const MAIL_MERGE_DATE As String = "Send Date"
    Public Const MAIL_MERGE_DATETIME As String = "Send Date Time"
    Public Const MAIL_MERGE_TIME As String = "Send Time"
    Public Const MAIL_MERGE_EMAIL As String = "Email"
    Public Const MAIL_MERGE_Name As String = "Name"

    'For chinese traditional version

    Public Const MAIL_MERGE_DATE_CHT As String = "Send Date"
    ''' <summary>
    ''' The traditional and simplified Chinese sets hold the same text as the English set, so all
    ''' three languages produce the same tokens.
    ''' </summary>
    Public Const MAIL_MERGE_DATETIME_CHT As String = "Send Date Time"
    Public Const MAIL_MERGE_TIME_CHT As String = "Send Time"
    Public Const MAIL_MERGE_EMAIL_CHT As String = "Email"
    Public Const MAIL_MERGE_Name_CHT As String = "Name"

    'For chinese simplified version

    Public Const MAIL_MERGE_DATE_CHS As String = "Send Date"
    Public Const MAIL_MERGE_DATETIME_CHS As String = "Send Date Time"
    Public Const MAIL_MERGE_TIME_CHS As String = "Send Time"
    Public Const MAIL_MERGE_EMAIL_CHS As String = "Email"
    Public Const MAIL_MERGE_Name_CHS As String = "Name"

    ''' <summary>
    ''' A "1"/"0" switch, stored as a string like the other flags here.
    ''' </summary>
    Public Const STR_ENABLE_MAIL_MERGE As String = "1"
    Public Const STR_DISABLE_MAIL_MERGE As String = "0"

#End Region

#Region "Database Constant"
    'Database field length
    Public Const LENGTH_EMAIL As Integer = 255
    ''' <summary>
    ''' Maximum field lengths in characters, all 255 except the delimiter.
    ''' </summary>
    Public Const LENGTH_DESC As Integer = 255
    Public Const LENGTH_MAIL_SETTING As Integer = 255
    Public Const LENGTH_SERVER_CONFIG_SETTING As Integer = 255
    ''' <summary>
    ''' A length of 1 means a delimiter is a single character.
    ''' </summary>
    Public Const LENGTH_DELIMITER As Integer = 1
#End Region

#Region "Registration Constant"
    Public Const REG_VENDOR_NAME As String = "SolriTia"
    Public Const REG_SOFTWARE_NAME As String = "PR-MMM"

    Public Const REG_LANG_CODE As String = "Lang Code"
    Public Const REG_SEND_FROM As String = "Send From"
    Public Const REG_REPLY_TO As String = "Reply To"
    Public Const REG_REGISTER As String = "Register"
    Public Const REG_LIVE_SN As String = "Live SN"
    Public Const REG_REGISTRATION_NAME As String = "Registration Name"
    Public Const REG_CONTACT_EMAIL As String = "Contact Email"
    Public Const REG_CONTACT_PHONE As String = "Contact Phone"
    Public Const REG_FAX As String = "Fax"
    Public Const REG_SN As String = "SN"
    Public Const REG_HELP_LINK As String = "HELP"
    Public Const REG_VERSION_NO As String = "VERSION"
    Public Const REG_ACTIVATION_CODE As String = "Activation Code"
    Public Const REG_LAST_AUTH_DATE As String = "Last Auth Date"
    Public Const REG_SEND_COUNT As String = "Send Count"
    Public Const REG_FAILED_ONLINE_COUNT As String = "Failed Count"
    Public Const REG_BLOCK_SIZE As String = "Block Size"
    Public Const REG_WAIT_INTERVAL As String = "Wait Interval"
    Public Const REG_SOLRITIA_WEB_LINK As String = "SolriTia Web Link"
    ''' <summary>
    ''' Registry value names contain spaces and are matched as written. This one is "Sub Version",
    ''' so the stored entry does not read as an expiry flag.
    ''' </summary>
    Public Const REG_EXPIRED_FLAG As String = "Sub Version"
    Public Const STR_VALIDATION_SERVER As String = "support.vendor.example"


    'Lang Setting
    Public Const STR_LANG_EN_US As String = "en-US"
    Public Const STR_LANG_ZH_CHT As String = "zh-CHT"
    Public Const STR_LANG_ZH_CHS As String = "zh-CHS"

    'Bounce mail type
    Public Const BOUNCE_HARD_TYPE As Integer = 0
    Public Const BOUNCE_SOFT_TYPE As Integer = 1

    'Opt Out Type
    Public Const OPTOUT_TYPE_BY_APPLICATION As Integer = 0
    Public Const OPTOUT_TYPE_BY_USER As Integer = 1

    'Resizable data grid column name template
    Public Const STR_DATAGRID_COL_NAME As String = "COL_{0}"
    ''' <summary>
    ''' STR_DATAGRID_COL_NAME above is a composite format string.
    ''' String.Format(STR_DATAGRID_COL_NAME, 7) gives "COL_7". Indexes 0 through 29 give as many
    ''' distinct names as DATAGRID_COL_COUNT.
    ''' </summary>
    Public Const DATAGRID_COL_COUNT As Integer = 30

    Public Const FN_EMAIL As String = "EMAIL"
    Public Const FN_NAME As String = "NAME"

    'Subject prefix for unsubscrib email
    Public Const STR_UNSUBSCRIB_SUBJECT As String = "Unsubscribe From Mailing List"
    Public Const STR_UNSUBSCRIB_SUBJECT_WARNING As String = "*** Please do not change this line ***"
    ''' <summary>
    ''' This is the same text as the line above with each space replaced by "+".
    ''' </summary>
    Public Const STR_UNSUBSCRIB_SUBJECT_WARNING_SSL As String = "***+Please+do+not+change+this+line+***"

    'Sql generation constant

    Public Const SQL_POSSIBLE_RANGE As Integer = 100
    Public Const SQL_OR_MAXIMUM_COUNT As Integer = 50

    'Bounce management constant
    Public Const STR_BOUNCE_TYPE As String = "Bounce_Type"
    Public Const STR_ACTION As String = "Action"
    Public Const STR_READ As String = "Read"
    Public Const STR_PATH As String = "Path"

    'Prview constant
    Public Const PREVIEW_LIMIT_OF_RECORD As Integer = 10


    ''' <summary>
    ''' Standard SMTP and POP3 port numbers, kept as strings. They must be parsed before any numeric
    ''' use.
    ''' </summary>
    Public Const STR_DEFAULT_SMTP_PORT_N0 As String = "25"
    Public Const STR_DEFAULT_POP3_PORT_N0 As String = "110"


    Public Const STR_REQUEST_OPTOUT As String = "1"
    Public Const STR_NOT_REQUEST_OPTOUT As String = "0"
    Public Const STR_REQUEST_BOUNCE As String = "1"
    Public Const STR_NOT_REQUEST_BOUNCE As String = "0"
    Public Const STR_INCLUDE_FOORTER As String = "1"
    Public Const STR_EXCLUDE_FOORTER As String = "0"


    ''' <summary>
    ''' Request types map bounce to "0" and opt-out to "1". STR_REQUEST_OPTOUT and
    ''' STR_REQUEST_BOUNCE above are both "1", so a request type and a request flag cannot be told
    ''' apart by value alone.
    ''' </summary>
    Public Const STR_REQUEST_TYPE_BOUNCE As String = "0"
    Public Const STR_REQUEST_TYPE_OPTOUT As String = "1"

    Public Const NO_OF_FAILED_ONLINE_LIMIT As Integer = 10

    Public Const STR_SN_KEY As String = "SN_KEY_HERE______"
    Public Const STR_ACT_CODE_KEY As String = "ACT_CODE_KEY____"
    Public Const STR_LAST_AUTH_DATE_KEY As String = "LAST_AUTH_KEY___"
    Public Const STR_SENT_COUNT_KEY As String = "SENT_COUNT_KEY__"
    Public Const STR_FAILED_ONLINE_KEY As String = "FAILED_ONL_KEY__"
    Public Const STR_EXPIRED_FLAG_KEY As String = "EXPIRED_KEY_____"

    'Platfrom setting constant for registration
    Public Const APPLICATION_REG_CURRENT_VERSION As String = "CurVer"

    Public Const EXCEL_CURRENT_VERSION_FORMAT As String = "Excel.Application."

    Public Const EXCEL_VERSION_9 As Integer = 9

    ''' <summary>
    ''' These codes are strings so that their leading zeros survive. "001" stored as an Integer
    ''' would come back as 1.
    ''' </summary>
    Public Const PRODUCT_CODE As String = "001"
    Public Const VERSION_CODE As String = "02"
    Public Const RESELLER_CODE As String = "000"
    Public Const PRODUCT_TYPE_TRIAL As String = "T"
    Public Const PRODUCT_TYPE_LIVE As String = "F"
    Public Const PRODUCT_TYPE_SPONSOR As String = "S"

    Public Const Length_ADO_TABLE_NAME As Integer = 30

    Public Const OPT_OUT_FILE_PATH As String = "..\OptOut\"
    Public Const OPT_OUT_UNDETERMINE_FILE_PATH As String = "..\OptOut_Undetermine\"
    ''' <summary>
    ''' The opt-out and bounce folder paths end in a backslash, so a file name plus this extension
    ''' can be joined on directly.
    ''' </summary>
    Public Const OPT_OUT_FILE_EXT As String = ".eml"
    Public Const BOUNCE_UNDETERMINE_FILE_PATH As String = "..\Bounce_Undetermine\"

    Public Const STR_CHAR_UNDER_SCORE As Char = "_"
    Public Const STR_CHAR_SLASH As Char = "\"

    ''' <summary>
    ''' Used as a custom numeric format, ten zeros pad a number to ten digits:
    ''' 42.ToString("0000000000") gives "0000000042". Longer numbers print in full.
    ''' </summary>
    Public Const STR_CONST_FILE_ID_LENGTH As String = "0000000000"

    Public Const MAX_FAIL_COUNT As Integer = 20

#End Region

#Region "Database Backup Constant"
    Public Const BACKUP_FILE_PATH As String = "..\Backup\"
    Public Const TEMP_FILE_PATH As String = "..\Temp\"

    ''' <summary>
    ''' This is the file name at the end of DB_DATASOURCE, so the two must change together.
    ''' </summary>
    Public Const DB_NAME As String = "PR-MMM.dbm"
    Public Const DB_BAK_EXT As String = ".bak"

    ''' <summary>
    ''' As a numeric format, "00" gives two digits: 3 becomes "03". This covers numbers up to
    ''' DB_MAX_BACKUP's 5 with room to spare.
    ''' </summary>
    Public Const STR_BACKUP_FORMAT As String = "00"
    Public Const DB_MAX_BACKUP As Integer = 5

    Public Const SOLRITIA_PROCESS_NAME As String = "SolriTia"

    Public Const DB_COMPACT_NAME As String = "Compact.dbm"
#End Region

#Region "Web Server Parameter Query String"
    ''' <summary>
    ''' Parameter names sent in query strings. They are lower-case with underscores, unlike the
    ''' spaced REG_ names they correspond to.
    ''' </summary>
    Public Const STR_QUERY_SN As String = "sn"
    Public Const STR_QUERY_REGISTRATION_NAME As String = "registration_name"
    Public Const STR_QUERY_CONTACT_EMAIL As String = "contact_email"
    Public Const STR_QUERY_CONTACT_PHONE As String = "contact_phone"
    Public Const STR_QUERY_FAX As String = "fax"
    Public Const STR_QUERY_PRODUCT_CODE As String = "product_code"
    Public Const STR_QUERY_HARDWARE_INFO As String = "hardware_info"
    Public Const STR_QUERY_ACTIVATION_CODE As String = "activation_code"
    Public Const STR_QUERY_LANG_CODE As String = "lang_code"

#End Region

#Region "Mail Window String Constant"
    Public Const STR_NOT_POP_BEFORE_SEND As String = "0"
    Public Const STR_POP_BEFORE_SEND As String = "1"
    Public Const STR_NO_SMTP_AUTH As String = "0"
    Public Const STR_SMTP_AUTH As String = "1"
    ''' <summary>
    ''' Both intervals are strings and need parsing before use.
    ''' </summary>
    Public Const STR_POP_WAIT_INTERVAL As String = "40"
    Public Const STR_POP_INTERVAL As String = "15"

    '' email optout indictor

    Public Const STR_OPTOUT_INDICATOR As String = "Indictor"

#End Region

#Region "Character set and encoding constant"
    Public Const STR_CHARSET_UTF7 As String = "UTF-7"
    Public Const STR_CHARSET_UTF8 As String = "UTF-8"
    Public Const STR_CHARSET_GB2312 As String = "GB2312"
    Public Const STR_CHARSET_ASCII As String = "ASCII"
    Public Const STR_CHARSET_UNICODES As String = "Unicode"
    Public Const STR_CHARSET_BIG5 As String = "Big5"
    Public Const STR_CHARSET_DEFAULT As String = "Default"
    Public Const STR_ENCODING_QUOATEDPRINTABLE As String = "Quoated Printable"
    Public Const STR_ENCODING_BASE64 As String = "Base64"
#End Region

#Region "SSL"
    ''' <summary>
    ''' A connection flag: "1" means SSL and "0" means no SSL.
    ''' </summary>
    Public Const STR_NOT_SSL_CONNECTION As String = "0"
    Public Const STR_SSL_CONNECTION As String = "1"
#End Region
    Public Const DOCTRAN_DIR As String = "..\DocToHTML\"
    Public Const HTMLFILE_FILENAME As String = "File.html"
    ''' <summary>
    ''' Both folder names are built from the base name of HTMLFILE_FILENAME ("File") plus "_files"
    ''' or ".files". Renaming the HTML file means renaming both folders.
    ''' </summary>
    Public Const HTMLIMG_DIR As String = "File_files"
    Public Const HTMLIMG_DIR2 As String = "File.files"
End Class
