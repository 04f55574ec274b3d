' Reads settings from application configuration, falls back to the local-machine registry, writes
' registry settings and looks up labels from an embedded resource. ParameterList is a simple
' name-to-value bag. SequenceCatalog issues numbers from a sequence table by reading, incrementing
' and writing inside one transaction. StatementCatalog loads SQL text from XML files into a
' per-DBMS cache, which GetStatement searches with a DEFAULT fallback; StatementCatalog.Init must
' run before GetStatement returns anything.
Imports System.Configuration
Imports Microsoft
Imports Microsoft.Win32
Imports Infrastructure.Resource

Namespace Resource
    Public Class ConfigManager


#Region " Declarations "

        ''' <summary>
        ''' Registry settings live under LocalMachine\SOFTWARE\vendor\product; these two fields name
        ''' the vendor and product levels.
        ''' </summary>
        Protected Shared m_RegKeyVendor As String = "SolriTia"
        Protected Shared m_RegKeyProduct As String = "PR-MMM"

        ''' <summary>
        ''' Labels come from the InfLabel resource embedded in this assembly, resolved for the
        ''' current UI culture.
        ''' </summary>
        Protected Shared m_InfLabel As System.Resources.ResourceManager = New System.Resources.ResourceManager("Infrastructure.InfLabel", GetType(ConfigManager).Assembly)

#End Region

        ''' <summary>
        ''' Returns Nothing when the vendor or product key is absent. Returns an empty string when
        ''' the product key exists but has no value with that name. Keys are opened read-only.
        ''' </summary>
        Public Shared Function GetRegConfig(ByVal parameter As String) As String

            Dim Rk As RegistryKey

            Rk = Registry.LocalMachine
            ' Existence is checked first because OpenSubKey returns Nothing for a missing key, and
            ' the nested Using chain below dereferences each level.
            If Not IsRegConfigExist(Rk) Then Return Nothing
            Using Sw As RegistryKey = Rk.OpenSubKey("SOFTWARE")
                Using Vn As RegistryKey = Sw.OpenSubKey(m_RegKeyVendor)
                    Using Pr As RegistryKey = Vn.OpenSubKey(m_RegKeyProduct)
                        Return Pr.GetValue(parameter, String.Empty)
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Walks SOFTWARE, vendor and product under the given root, disposing each opened key. It
        ''' returns False for a Nothing root or at the first missing level.
        ''' </summary>
        Public Shared Function IsRegConfigExist(ByVal rk As RegistryKey) As Boolean

            If rk Is Nothing Then Return False
            Using Sw As RegistryKey = rk.OpenSubKey("SOFTWARE")
                If Sw Is Nothing Then Return False
                Using Vn As RegistryKey = Sw.OpenSubKey(m_RegKeyVendor)
                    If Vn Is Nothing Then Return False
                    Using Pr As RegistryKey = Vn.OpenSubKey(m_RegKeyProduct)
                        Return Pr IsNot Nothing
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' CreateSubKey opens existing keys or creates missing ones with write access, so writing
        ''' under LocalMachine needs matching rights. A failure propagates as an exception rather
        ''' than as False; True means the value was written.
        ''' </summary>
        Public Shared Function SetRegConfig(ByVal regKey As String, _
                                             ByVal regValue As String) As Boolean

            Dim Rk As RegistryKey
            Dim Rtn As Boolean = False

            Try
                Rk = Registry.LocalMachine
                Using Sw As RegistryKey = Rk.CreateSubKey("SOFTWARE")
                    If Not Sw Is Nothing Then
                        Using Vn As RegistryKey = Sw.CreateSubKey(m_RegKeyVendor)
                            If Not Vn Is Nothing Then
                                Using Pr As RegistryKey = Vn.CreateSubKey(m_RegKeyProduct)
                                    If Not Pr Is Nothing Then
                                        Pr.SetValue(regKey, regValue)
                                        Rtn = True
                                    End If
                                End Using
                            End If
                        End Using
                    End If
                End Using
            Catch E As Exception
                Throw E
            End Try

            Return Rtn
        End Function

        Public Shared Function GetConfig(ByVal parameter As String) As String

            ' AppSettings wins when set; VB string comparison treats Nothing and "" as equal, so
            ' an absent or empty setting both fall through to the registry.
            If ConfigurationManager.AppSettings(parameter) <> Nothing Then
                Return ConfigurationManager.AppSettings(parameter)
            Else
                Return GetRegConfig(parameter)
            End If
        End Function

        Public Shared Function IsDebugging() As Boolean

            Dim Param As String

            Param = GetConfig("DEBUG")
            ' Case-insensitive compare with "True", so "true" or "TRUE" enables debugging; Nothing
            ' or any other text gives False.
            If String.Compare(Param, Boolean.TrueString, True) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Shared Function GetEnvID() As String

            Return GetConfig("SYS_ENV_ID")

        End Function

        Public Shared Function GetSystemName() As String

            Return GetConfig("SYS_NAME")

        End Function

        Public Shared Function GetDateFormat() As String

            Return GetConfig("FMT_DATE")

        End Function

        Public Shared Function GetTimeFormat() As String

            Return GetConfig("FMT_TIME")

        End Function

        Public Shared Function GetDateTimeFormat() As String

            ' Joined by one space, e.g. "dd/MM/yyyy" and "HH:mm" give "dd/MM/yyyy HH:mm".
            Return GetDateFormat() & " " & GetTimeFormat()

        End Function

        Public Shared Function GetEditDateFormat() As String

            Return GetConfig("FMT_DATE_EDIT")

        End Function

        Public Shared Function GetNumericFormat() As String

            Return GetConfig("FMT_NUMERIC")

        End Function

#Region " String Translation APIs "

        Public Shared Function GetInfLabel(ByVal key As String) As String

            ' ResourceManager.GetString returns Nothing for an unknown key.
            Return m_InfLabel.GetString(key)
        End Function

#End Region


    End Class


    ''' <summary>
    ''' Name-to-object map: setting an existing name replaces its value, and reading a missing name
    ''' gives Nothing.
    ''' </summary>
    Public Class ParameterList

        Private m_List As Hashtable


        Public Sub New()

            m_List = New Hashtable
        End Sub

        ''' <summary>
        ''' A Nothing name makes the Hashtable throw ArgumentNullException.
        ''' </summary>
        Public Sub SetParameter(ByVal paramName As String, _
                                ByVal paramValue As Object)

            If m_List.Contains(paramName) Then
                m_List.Item(paramName) = paramValue
            Else
                m_List.Add(paramName, paramValue)
            End If
        End Sub

        Public Function GetParameter(ByVal paramName As String) As Object

            If m_List.Contains(paramName) Then
                Return m_List.Item(paramName)
            Else
                Return Nothing
            End If
        End Function

    End Class


    ''' <summary>
    ''' Number generator built on AppHandler, using its inherited record DAO, application
    ''' transaction and client session.
    ''' </summary>
    Public Class SequenceCatalog

        Inherits Application.AppHandler


        Public Sub New(ByVal clientInfo As Application.AppSession)

            MyBase.New(clientInfo)
        End Sub

        ''' <summary>
        ''' Left empty, so the base class's calls to these hooks do nothing for this handler.
        ''' </summary>
        Protected Overrides Sub SetDaoTransaction()

        End Sub

        Protected Overrides Sub RemoveDao()

        End Sub

        Protected Overridable Function GetSequence(ByVal seqCode As String, _
                                                   ByVal exceptionThrown As Boolean) As Entity.SequenceRO

            Dim rec As New Entity.SequenceRO


            rec.FLD_RUNNING_CD = seqCode
            ' Looks up by primary key with only the running code filled in.
            rec = m_RecordDao.FindByPrimaryKey(rec)
            ' A missing sequence throws a plain Exception when exceptionThrown is True; otherwise
            ' Nothing is returned to the caller.
            If rec Is Nothing And exceptionThrown Then
                Throw New Exception()
            End If
            Return rec
        End Function

        Protected Overridable Sub UpdateSequence(ByVal rec As Entity.SequenceRO)

            ' Values are formatted into the statement text: the number via CStr, and the timestamp
            ' and running code through SqlBuilder's literal helpers.
            Const SQL_UPDATE_SEQ As String = "update {0} set last_used_no={1}, last_modify_dttm={2} where running_cd={3}"

            Dim Usr, Stmt As String


            If ClientInfo Is Nothing Then Usr = "" Else Usr = ClientInfo.CurrentUserID
            Stmt = String.Format(SQL_UPDATE_SEQ, _
                                 rec.TableName, _
                                 CStr(rec.FLD_LAST_USED_NO), _
                                 Data.Sql.SqlBuilder.ToSQLDate(DateTime.Now), _
                                 Data.Sql.SqlBuilder.ToTextExpr(rec.FLD_RUNNING_CD))

            ' Runs after GetNextValue has begun its transaction and set it as this handler's
            ' Transaction.
            m_RecordDao.InitDbConn()
            m_RecordDao.GetDbConn.ExecuteNonQuery(Stmt)
        End Sub

        Protected Overridable Sub Increase(ByVal rec As Entity.SequenceRO)

            Dim nextValue As Long

            ' Example: last 98, step 5, maximum 100 gives 103, which is over 100. A recycling
            ' sequence then restarts at its minimum, and the minimum itself is the value handed
            ' out; a non-recycling sequence throws.
            nextValue = rec.FLD_LAST_USED_NO + rec.FLD_INCREMENT_BY

            If nextValue > CLng(rec.FLD_MAX_VALUE) Then
                If rec.FLD_IS_RECYCLE Then
                    rec.FLD_LAST_USED_NO = rec.FLD_MIN_VALUE
                Else
                    Throw New Exception(String.Format("Sequence {0} exceeds maximum and cannot recycle.", rec.FLD_RUNNING_DESC))
                End If
            Else
                rec.FLD_LAST_USED_NO = nextValue
            End If
        End Sub


        ''' <summary>
        ''' Reads the stored value without incrementing it; throws if the code is unknown.
        ''' </summary>
        Public Function GetCurrentValue(ByVal companyCode As String, _
                                        ByVal seqCode As String) As Long

            Dim rec As Entity.SequenceRO


            rec = GetSequence(seqCode, True)
            Return rec.FLD_LAST_USED_NO
        End Function

        Public Function GetNextValue(ByVal seqCode As String) As Long

            Dim rec As Entity.SequenceRO


            ' Read, increment and write share one transaction, so the new value commits only if
            ' the update succeeds; any failure rolls back and rethrows.
            m_AppTrans.BeginTrans()
            Transaction = m_AppTrans

            Try
                rec = GetSequence(seqCode, True)
                Increase(rec)
                UpdateSequence(rec)
                m_AppTrans.CommitTrans()
            Catch Ex As Exception
                m_AppTrans.RollbackTrans()
                Throw Ex
            End Try

            ' Returns the value just written, taken from the in-memory record after commit.
            Return rec.FLD_LAST_USED_NO
        End Function

    End Class


    ''' <summary>
    ''' Cache of SQL text loaded from XML files, keyed first by DBMS name and then by statement ID,
    ''' both upper-cased.
    ''' </summary>
    Public Class StatementCatalog

        Protected Const XMLTAG_STATEMENT As String = "statement"

        Protected Const XMLATTR_ID As String = "id"
        Protected Const XMLATTR_DBMS As String = "dbms"
        Protected Const XMLATTR_TEXT As String = "text"

        Protected Shared m_StmtLib As Hashtable


        Public Shared Function Init() As Boolean

            Dim DbmsList As String
            Dim StmtLibDir As System.IO.DirectoryInfo
            Dim StmtLibFile As System.IO.FileInfo
            Dim StmtXml As System.Xml.XmlDocument
            Dim Msg As String
            Dim Nodes As System.Xml.XmlNodeList
            Dim Node As System.Xml.XmlNode
            Dim StmtText As String
            Dim StmtId As String

            Dim Path As String

            ' The directory comes from the PATH_STMTLIB app setting; every file in it is parsed,
            ' whatever its extension.
            Path = ConfigurationManager.AppSettings("PATH_STMTLIB")

            Try
                ' A missing setting or directory logs a warning and leads to False without
                ' creating the cache.
                If Path Is Nothing OrElse Not System.IO.Directory.Exists(Path) Then
                    Msg = "Path for statement library STMTLIB_PATH has not been set correctly."
                    Logging.Logger.LogWarning(Msg)
                    Logging.Logger.LogWarningEvent(Msg)
                    Exit Try
                End If

                StmtLibDir = New System.IO.DirectoryInfo(Path)
                For Each StmtLibFile In StmtLibDir.GetFiles
                    StmtXml = New System.Xml.XmlDocument
                    ' With no resolver, Load does not fetch external DTDs or entities.
                    StmtXml.XmlResolver = Nothing
                    ' A file that fails to parse is logged, then finds no statement elements in
                    ' the empty document and is also reported as having none.
                    Try
                        StmtXml.Load(StmtLibFile.FullName)
                    Catch Ex As Exception
                        Msg = String.Format("Error(s) in {0}: {1}", StmtLibFile.FullName, Ex.ToString)
                        Logging.Logger.LogError(Msg)
                    End Try

                    Nodes = StmtXml.GetElementsByTagName(XMLTAG_STATEMENT)
                    If Nodes.Count > 0 Then
                        For Each Node In Nodes
                            ' The cache is created only when a statement element is found, so it
                            ' stays Nothing otherwise, which GetStatement reports as not loaded.
                            If m_StmtLib Is Nothing Then m_StmtLib = New Hashtable
                            StmtId = Xml.XmlUtility.GetAttributeValue(Node.Attributes(XMLATTR_ID))
                            If StmtId IsNot Nothing Then StmtId = StmtId.ToUpper
                            DbmsList = Xml.XmlUtility.GetAttributeValue(Node.Attributes(XMLATTR_DBMS))
                            ' A statement without a dbms attribute goes to the DEFAULT bucket; a
                            ' given value is used whole as one key.
                            If DbmsList Is Nothing Then DbmsList = "DEFAULT" Else DbmsList = DbmsList.ToUpper
                            ' Text is read from the child element named text, not from an
                            ' attribute.
                            StmtText = Xml.XmlUtility.GetNodeText(Node.SelectSingleNode(XMLATTR_TEXT))
                            ' Entries missing an id or text are skipped without a log entry.
                            If StmtId IsNot Nothing AndAlso StmtText IsNot Nothing AndAlso DbmsList IsNot Nothing Then
                                PutStatement(StmtId, DbmsList, StmtText)
                            End If
                        Next
                        Logging.Logger.LogInfo(StmtLibFile.FullName & " loaded.")
                    Else
                        Msg = "Cannot find any statement in " & StmtLibFile.FullName
                        Logging.Logger.LogWarning(Msg)
                    End If
                Next
                ' True even when some files failed to parse or held no statements; only an
                ' exception outside the per-file parse gives False.
                Return True

            Catch ex As Exception
                Msg = "Error occurred when loading statements: " & ex.ToString
                Logging.Logger.LogError(Msg)
                Logging.Logger.LogErrorEvent(Msg)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' A later definition of the same ID for the same DBMS overwrites the earlier one, so file
        ''' enumeration order decides which wins.
        ''' </summary>
        Protected Shared Sub PutStatement(ByVal stmtId As String, _
                                          ByVal dbms As String, _
                                          ByVal text As String)

            Dim StmtLib As Hashtable

            If m_StmtLib.Contains(dbms) Then
                StmtLib = m_StmtLib.Item(dbms)
            Else
                StmtLib = New Hashtable
                m_StmtLib.Add(dbms, StmtLib)
            End If
            If StmtLib.Contains(stmtId) Then
                StmtLib.Item(stmtId) = text
            Else
                StmtLib.Add(stmtId, text)
            End If
        End Sub

        ''' <summary>
        ''' Assumes the cache exists; GetStatement checks that before calling.
        ''' </summary>
        Protected Shared Function StatementExists(ByVal stmtId As String, _
                                                  ByVal dbms As String) As Boolean

            If m_StmtLib.Contains(dbms) Then
                If DirectCast(m_StmtLib.Item(dbms), Hashtable).Contains(stmtId) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        Public Shared Function GetStatement(ByVal stmtId As String, _
                                            Optional ByVal dbms As Data.DBVendor = Data.DBVendor.DefaultDbmsVendor) As String

            ' The enum member's name, upper-cased, must equal a dbms attribute value for a
            ' vendor-specific match.
            Dim DbmsKey As String = dbms.ToString.ToUpper

            If m_StmtLib Is Nothing Then
                Logging.Logger.LogError(String.Format("Statement {0} not found as statement catalog hasn't been loaded.", stmtId))
                Return Nothing
            ElseIf StatementExists(stmtId.ToUpper, DbmsKey) Then
                Return DirectCast(m_StmtLib.Item(DbmsKey), Hashtable).Item(stmtId.ToUpper)
            ElseIf StatementExists(stmtId.ToUpper, "DEFAULT") Then
                Return DirectCast(m_StmtLib.Item("DEFAULT"), Hashtable).Item(stmtId.ToUpper)
            Else
                Logging.Logger.LogError(String.Format("Statement {0} not found in statement catalog.", stmtId))
                Return Nothing
            End If

        End Function

    End Class

End Namespace
