' Checks and records the product licence kept in the registry through ConfigManager. A stored
' encrypted activation code holds this machine's hard-disk volume serial, the product code "001",
' a yyyyMMdd start date and a day count. ValidateVersion accepts it only when it matches this
' machine, today is within its window and the stored expired flag decrypts to "0"; it then picks
' the edition from the last character of the decrypted Live SN. IsExpire writes the flag to "1"
' whenever it finds the licence expired, and only a passed OnlineValidation writes it back to "0"
' and resets the failed-call counter. GetRegInfo reads all entries into a LicenseRegInfo, and each
' Update method writes one entry.
Imports System
Imports System.Threading
Imports MELRANIX.WinsForm.Common.Message
Imports Infrastructure
Imports Infrastructure.Resource
Imports Infrastructure.Security
Imports MELRANIX.WinsForm.OnlineValidationWS
Imports System.Resources
Namespace Common.License
    Public Class LicenseManager
        ''' <summary>
        ''' Returns True only when the stored activation code passes IsValidActivationCode and
        ''' IsExpire and the edition letter matches; any exception leaves the result False. Because
        ''' IsExpire can write the expired flag, calling this may change the registry.
        ''' </summary>
        Public Shared Function ValidateVersion(ByVal VersionType As String) As Boolean
            Dim validateSuccess As Boolean = False
            Dim encryptedActivationCode As String, activationCode As String


            Try


                encryptedActivationCode = ConfigManager.GetRegConfig("Activation Code")

                Try
                    ' The Live SN, not the activation code, supplies the edition: it is decrypted
                    ' into activationCode, and a decrypt failure leaves it empty so that no
                    ' edition matches.
                    activationCode = Cryptor.Decrypt("SN_KEY_PLACEHOLDER", ConfigManager.GetRegConfig("Live SN"))
                Catch ex As Exception
                    activationCode = ""
                End Try


                If IsValidActivationCode(encryptedActivationCode) AndAlso Not IsExpire(encryptedActivationCode) Then

                    ' Example: for "F", a Live SN ending in "F" passes, and so does one made only
                    ' of digits; for "T" or "S" only a matching last character passes. An empty
                    ' Live SN fails all three, as Right gives "" and IsNumeric("") is False.
                    If String.Compare("F", VersionType) = 0 Then
                        If String.Compare(Right(activationCode, 1), VersionType) = 0 Then
                            validateSuccess = True
                        ElseIf IsNumeric(activationCode) Then
                            validateSuccess = True
                        End If
                    Else
                        If String.Compare(Right(activationCode, 1), VersionType) = 0 Then
                            validateSuccess = True
                        End If
                    End If



                End If

            Catch ex As Exception
            End Try

            Return validateSuccess
        End Function

        Public Shared Function IsLiveVersion() As Boolean
            Return ValidateVersion("F")
        End Function

        Public Shared Function IsTrialVersion() As Boolean
            Return ValidateVersion("T")
        End Function

        Public Shared Function IsSponsorVersion() As Boolean
            Return ValidateVersion("S")
        End Function

        ''' <summary>
        ''' Decrypts the serial and checks its shape: trimmed length 15, characters 6–8 equal to
        ''' "001" and 9–10 equal to "02", compared ignoring case. Empty text, a decrypt failure or
        ''' any other exception returns False.
        ''' </summary>
        Public Shared Function IsValidSN(ByVal strSN As String) As Boolean
            Dim isValid As Boolean = True


            Try
                strSN = Cryptor.Decrypt("", strSN)

                If String.Compare(strSN, "") = 0 Then
                    isValid = False
                ElseIf strSN.Trim.Length <> 15 Then
                    isValid = False
                ElseIf String.Compare(strSN.Substring(6, 3), "001", True) <> 0 Then
                    isValid = False
                ElseIf String.Compare(strSN.Substring(9, 2), "02", True) <> 0 Then
                    isValid = False

                End If

                Return isValid

            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Decrypted layout, 31 characters: 0–15 the volume serial of this machine's hard disk,
        ''' 16–18 "001", then 12 digits at 19–30, which IsExpire and GetDaysToExpire read as an
        ''' 8-digit yyyyMMdd start date and a 4-digit day count. The serial comparison ignores case;
        ''' any exception returns False.
        ''' </summary>
        Public Shared Function IsValidActivationCode(ByVal strActivationCode As String) As Boolean
            Dim isValid As Boolean = True


            Try
                strActivationCode = Cryptor.Decrypt("", strActivationCode)

                If strActivationCode.Trim.Length <> 31 Then
                    isValid = False
                ElseIf String.Compare(strActivationCode.Substring(0, 16), HardwareInfoUtility.GetHardDiskVolumeSN(), True) <> 0 Then
                    isValid = False
                ElseIf String.Compare(strActivationCode.Substring(16, 3), "001", True) <> 0 Then
                    isValid = False
                ElseIf Not IsNumeric(strActivationCode.Substring(19)) Then
                    isValid = False
                End If

                Return isValid

            Catch ex As Exception
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Reads every licence entry into a new LicenseRegInfo. SN and activation code are stored
        ''' decrypted, with "" on a decrypt failure, next to their raw forms; the other entries,
        ''' including Live SN, Failed Count and Sub Version, are kept as stored, so callers decrypt
        ''' them themselves. An error in a later read stops the filling and the partly filled object
        ''' is returned.
        ''' </summary>
        Public Shared Function GetRegInfo() As LicenseRegInfo
            Dim regInfo As New LicenseRegInfo
            Dim encryptedActivationCode As String
            Dim encryptedSN As String

            Try
                encryptedSN = ConfigManager.GetRegConfig("SN")
                regInfo.EncryptedSN = encryptedSN
                Try
                    regInfo.SN = Cryptor.Decrypt("", encryptedSN)
                Catch ex As Exception
                    regInfo.SN = ""
                End Try

                encryptedActivationCode = ConfigManager.GetRegConfig("Activation Code")
                regInfo.EncryptedActivationCode = encryptedActivationCode
                Try
                    regInfo.ActivationCode = Cryptor.Decrypt("", encryptedActivationCode)
                Catch ex As Exception
                    regInfo.ActivationCode = ""
                End Try


                regInfo.Register = ConfigManager.GetRegConfig("Register")
                regInfo.Version = ConfigManager.GetRegConfig("VERSION")
                regInfo.LiveSN = ConfigManager.GetRegConfig("Live SN")

                regInfo.ContactEmail = ConfigManager.GetRegConfig("Contact Email")
                regInfo.ContactPhone = ConfigManager.GetRegConfig("Contact Phone")
                regInfo.Fax = ConfigManager.GetRegConfig("Fax")
                regInfo.RegistrationName = ConfigManager.GetRegConfig("Registration Name")
                regInfo.FailedOnlineCount = ConfigManager.GetRegConfig("Failed Count")
                regInfo.ExpiredFlag = ConfigManager.GetRegConfig("Sub Version")


            Catch ex As Exception

            End Try

            Return regInfo
        End Function

        ''' <summary>
        ''' Each Update method writes its value unchanged to one registry entry and returns True
        ''' unless SetRegConfig throws; values that are read back decrypted, such as the failed
        ''' count and the expired flag, must be encrypted by the caller first.
        ''' </summary>
        Public Shared Function UpdateSNFromReg(ByVal strSN As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("SN", strSN)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateRegister(ByVal strRegister As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Register", strRegister)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateLiveSN(ByVal strLiveSN As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Live SN", strLiveSN)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateRegistrationName(ByVal strRegistrationName As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Registration Name", strRegistrationName)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateContactEmail(ByVal strContactEmail As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Contact Email", strContactEmail)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateContactPhone(ByVal strContactPhone As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Contact Phone", strContactPhone)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateFax(ByVal strFax As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Fax", strFax)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateActivationCode(ByVal strActivationCode As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Activation Code", strActivationCode)

                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        Public Shared Function UpdateFailedOnlineCount(ByVal strFailedOnlineCount As String) As Boolean
            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Failed Count", strFailedOnlineCount)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        ''' <summary>
        ''' The expired flag lives under the "Sub Version" entry, and IsExpire treats anything but
        ''' an encrypted "0" as expired.
        ''' </summary>
        Public Shared Function UpdateExpiredFlag(ByVal strExpiredFlag As String) As Boolean

            Dim updateSuccess As Boolean = False
            Try
                ConfigManager.SetRegConfig("Sub Version", strExpiredFlag)
                updateSuccess = True
            Catch ex As Exception
            End Try
            Return updateSuccess
        End Function

        ''' <summary>
        ''' Only the exact text "1" counts as registered; a missing entry or any error gives False.
        ''' </summary>
        Public Shared Function IsRegister() As Boolean
            Dim isRegisted As Boolean = False
            Dim registedStatus As String

            Try
                registedStatus = ConfigManager.GetRegConfig("Register")
                If String.Compare(registedStatus, "1") = 0 Then
                    isRegisted = True
                End If
            Catch ex As Exception
            End Try

            Return isRegisted
        End Function

        ''' <summary>
        ''' Returns the remaining days as text, the localized LblExpired label once the end date has
        ''' passed, or "" when there is no code, the start date lies after today or the fields do
        ''' not parse. Example: a day count of 0030 and today 10 days after the start give 30 − 10 =
        ''' 20, so "20"; on the end day itself the result is "0", not expired.
        ''' </summary>
        Public Shared Function GetDaysToExpire() As String
            Dim daysToExpire As String = ""
            Dim endDate As DateTime
            Dim regDate As String
            Dim startDate As DateTime
            Dim regValidDate As String
            Dim encryptedActivationCode As String
            Dim residualDay As Long

            Try
                encryptedActivationCode = Formatter.ReplaceNullString(Cryptor.Decrypt("ACT_CODE_KEY_PLACEHOLDER", ConfigManager.GetRegConfig("Activation Code")))
            Catch ex As Exception
                encryptedActivationCode = ""
            End Try


            If String.Compare(encryptedActivationCode, "") <> 0 Then
                ' Fields follow the layout checked by IsValidActivationCode: 8 characters from
                ' position 19 for the start date, the rest for the day count.
                regDate = encryptedActivationCode.Substring(19, 8)
                regValidDate = encryptedActivationCode.Substring(27)

                Try
                    startDate = New DateTime(CInt(regDate.Substring(0, 4)), CInt(regDate.Substring(4, 2)), CInt(regDate.Substring(6)))
                    endDate = startDate.AddDays(CDbl(regValidDate))

                    ' Both dates are at midnight, so TotalDays is a whole number before it is
                    ' stored in the Long.
                    residualDay = endDate.Subtract(Date.Now.Date).TotalDays

                    If startDate <= Date.Now.Date Then
                        If residualDay < 0 Then

                            Dim rm As ResourceManager
                            rm = New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(LicenseManager).Assembly)
                            daysToExpire = rm.GetString("LblExpired")

                        Else

                            daysToExpire = residualDay.ToString

                        End If
                    End If
                Catch ex As Exception

                End Try

            End If


            Return daysToExpire
        End Function

        ''' <summary>
        ''' Starts from expired and clears it only when the code is valid for this machine, today
        ''' lies between the start and end dates inclusive, and the stored Sub Version flag decrypts
        ''' to "0". A decrypt or parse failure therefore counts as expired. When expired, an
        ''' encrypted "1" is written to the flag, so later checks stay expired until
        ''' OnlineValidation writes "0" again.
        ''' </summary>
        Public Shared Function IsExpire(ByVal strActivationCode As String) As Boolean
            Dim endDate As DateTime
            Dim startDate As DateTime
            Dim residualDay As Long
            Dim regValidDate As String
            Dim regDate As String
            Dim expired As Boolean = True
            Dim regInfo As LicenseRegInfo = New LicenseRegInfo
            Dim expiredFlag As String


            If IsValidActivationCode(strActivationCode) Then
                Try
                    regInfo = GetRegInfo()

                    expiredFlag = regInfo.ExpiredFlag
                    ' The argument arrives encrypted; from here on it holds the decrypted text.
                    strActivationCode = Formatter.ReplaceNullString(Cryptor.Decrypt("", strActivationCode))
                    expiredFlag = Formatter.ReplaceNullString(Cryptor.Decrypt("", expiredFlag))



                Catch ex As Exception
                    strActivationCode = ""
                    expiredFlag = ""
                End Try


                If String.Compare(strActivationCode, "") <> 0 Then

                    regDate = strActivationCode.Substring(19, 8)
                    regValidDate = strActivationCode.Substring(27)

                    Try
                        startDate = New DateTime(CInt(regDate.Substring(0, 4)), CInt(regDate.Substring(4, 2)), CInt(regDate.Substring(6)))
                        endDate = startDate.AddDays(CDbl(regValidDate))
                        residualDay = endDate.Subtract(Date.Now.Date).TotalDays

                        ' Example: a start date S with a day count of 30 is accepted from S
                        ' through S+30; on S+31 residualDay is −1 and the code is expired.
                        If residualDay >= 0 And startDate <= Date.Now.Date Then


                            If String.Compare(expiredFlag, "0") = 0 Then
                                expired = False
                            End If


                        End If
                    Catch ex As Exception
                    End Try

                End If
            End If

            If expired Then
                expiredFlag = Cryptor.Encrypt("EXPIRED_FLAG_KEY_PLACEHOLDER", "1")
                UpdateExpiredFlag(expiredFlag)
            Else

            End If

            Return expired
        End Function


        ''' <summary>
        ''' Shows a progress form while the web service checks the serial, the activation code and
        ''' this machine's volume serial, sending the UI culture name and product code "001". When
        ''' the call throws, the failed counter is raised and the call is treated as passed unless
        ''' the counter now exceeds 10, in which case Success stays False and Errors holds message
        ''' 107. When a reply comes back, a failed reply marked expired sets the expired flag to
        ''' "1", and a passed one resets the counter and the flag to "0".
        ''' </summary>
        Public Shared Function OnlineValidation(ByVal strActivationCode As String, ByVal sn As String) As ValidationResult
            Dim rm As ResourceManager
            Dim invokeSuccess As ValidationResult = New ValidationResult
            Dim encryptedNumber As String
            Dim exceedFailedOnlineLimit As Boolean
            Dim messages As New MessageList
            Dim validationService As OnlineValidationWS.OnlineValidationWS

            Dim progressForm As OnlineProgressForm

            progressForm = New OnlineProgressForm
            rm = New ResourceManager("MELRANIX.WinsForm.MainLabel", GetType(LicenseManager).Assembly)
            progressForm.Show()
            progressForm.Enabled = False
            progressForm.Enabled = True

            ' Set before the call so that the exception path, which returns this object, reports
            ' failure unless it sets Success itself.
            invokeSuccess.Success = False
            validationService = GetOnlineValidationAdapter()


            Try


                invokeSuccess = validationService.OnlineValidation(Thread.CurrentThread.CurrentUICulture.Name, sn, "001", strActivationCode, HardwareInfoUtility.GetHardDiskVolumeSN)


            Catch ex As Exception
                Dim errorMessages(0) As Object


                errorMessages(0) = MessageHelper.GetMessageText(107)

                ' The counter is raised before it is checked. Example: a stored 10 becomes 11, and
                ' 11 > 10 fails; starting from empty, ten failures in a row still pass and the
                ' eleventh fails.
                UpdateExceedFailedOnlineLimit()
                exceedFailedOnlineLimit = IsExceedFailedOnlineLimit()

                If exceedFailedOnlineLimit Then
                    invokeSuccess.Errors = errorMessages
                    progressForm.Close()

                    Return invokeSuccess
                Else
                    progressForm.Close()
                    invokeSuccess.Success = True

                    Return invokeSuccess

                End If
            End Try

            ' A failed reply that is not marked expired changes neither the counter nor the flag.
            If Not invokeSuccess.Success Then
                If invokeSuccess.IsExpired Then
                    UpdateExpiredFlag(Cryptor.Encrypt("EXPIRED_FLAG_KEY_PLACEHOLDER", "1"))
                End If

            Else
                encryptedNumber = Cryptor.Encrypt("FAILED_COUNT_KEY_PLACEHOLDER", "0")
                UpdateFailedOnlineCount(encryptedNumber)
                UpdateExpiredFlag(Cryptor.Encrypt("EXPIRED_FLAG_KEY_PLACEHOLDER", "0"))
            End If

            progressForm.Close()
            Return invokeSuccess
        End Function

        ''' <summary>
        ''' Adds one to the decrypted failed count and stores it encrypted again; an empty or
        ''' undecryptable count starts at "1", and a non-numeric count is left unchanged. Example:
        ''' "3" becomes "4".
        ''' </summary>
        Private Shared Sub UpdateExceedFailedOnlineLimit()
            Dim isExceedLimited As Boolean = False
            Dim regInfo As LicenseRegInfo = New LicenseRegInfo
            Dim failedCount As String


            Try
                regInfo = GetRegInfo()
                failedCount = Formatter.ReplaceNullString(Cryptor.Decrypt("FAILED_COUNT_KEY_PLACEHOLDER", regInfo.FailedOnlineCount))
            Catch ex As Exception
                failedCount = ""
            End Try

            If String.Compare(failedCount, "") = 0 Then
                failedCount = Cryptor.Encrypt("FAILED_COUNT_KEY_PLACEHOLDER", "1")
                UpdateFailedOnlineCount(failedCount)
            ElseIf IsNumeric(failedCount) Then
                failedCount = CStr(CDbl(failedCount) + 1)
                UpdateFailedOnlineCount(Cryptor.Encrypt("FAILED_COUNT_KEY_PLACEHOLDER", failedCount))
            End If
        End Sub

        ''' <summary>
        ''' True only when the decrypted count is numeric and greater than 10; an empty,
        ''' undecryptable or non-numeric count gives False.
        ''' </summary>
        Public Shared Function IsExceedFailedOnlineLimit() As Boolean
            Dim isExceedLimited As Boolean = False
            Dim regInfo As LicenseRegInfo = New LicenseRegInfo
            Dim failedCount As String

            Try
                regInfo = GetRegInfo()
                failedCount = Formatter.ReplaceNullString(Cryptor.Decrypt("FAILED_COUNT_KEY_PLACEHOLDER", regInfo.FailedOnlineCount))
            Catch ex As Exception
                failedCount = ""
            End Try

            If IsNumeric(failedCount) Then
                If CDbl(failedCount) > CDbl(10) Then
                    isExceedLimited = True
                End If
            End If

            Return isExceedLimited
        End Function


        ''' <summary>
        ''' Creates a new proxy on each call and points it over plain HTTP at the host from
        ''' GetOnlineServerAddress, followed by the fixed path
        ''' /OnlineValidation/OnlineValidationWS.asmx.
        ''' </summary>
        Private Shared Function GetOnlineValidationAdapter() As OnlineValidationWS.OnlineValidationWS
            Dim validationService As OnlineValidationWS.OnlineValidationWS = New OnlineValidationWS.OnlineValidationWS

            validationService.Url = "http://" + GetOnlineServerAddress() + "/OnlineValidation/OnlineValidationWS.asmx"


            Return validationService
        End Function

        ''' <summary>
        ''' Read once, before the first web-service call: under Mono that call swaps the
        ''' configuration system, and the program's appSettings are no longer seen after it.
        ''' </summary>
        Private Shared ReadOnly m_OnlineServerSetting As String = Formatter.ReplaceNullString(ConfigManager.GetConfig("ONLINE_VALIDATION_SERVER"))

        ''' <summary>
        ''' The licence server's host (and port) comes from the setting ONLINE_VALIDATION_SERVER;
        ''' none given means localhost.
        ''' </summary>
        Public Shared Function GetOnlineServerAddress() As String
            Dim onlineServerAddress As String

            onlineServerAddress = m_OnlineServerSetting

            If String.Compare(onlineServerAddress, "") = 0 Then
                onlineServerAddress = "localhost"
            End If
            Return onlineServerAddress
        End Function


    End Class

    ''' <summary>
    ''' Plain holder filled by GetRegInfo. The properties declare no type, so they hold Object. SN
    ''' and ActivationCode carry decrypted text, and EncryptedSN and EncryptedActivationCode carry
    ''' the raw entries. The other properties hold the registry values as stored, with LiveSN,
    ''' FailedOnlineCount and ExpiredFlag still encrypted.
    ''' </summary>
    Public Class LicenseRegInfo
        Private m_ActivationCode As String
        Private m_SN As String
        Private m_EncryptedActivationCode As String
        Private m_EncryptedSN As String
        Private m_Register As String
        Private m_Version As String
        Private m_LiveSN As String
        Private m_RegistrationName As String
        Private m_ContactEmail As String
        Private m_ContactPhone As String
        Private m_Fax As String
        Private m_FailedOnlineCount As String
        Private m_ExpiredFlag As String

        Public Property LiveSN()
            Get
                Return m_LiveSN
            End Get
            Set(ByVal Value)
                m_LiveSN = Value
            End Set
        End Property

        Public Property ExpiredFlag()
            Get
                Return m_ExpiredFlag
            End Get
            Set(ByVal Value)
                m_ExpiredFlag = Value

            End Set
        End Property
        Public Property RegistrationName()
            Get
                Return m_RegistrationName
            End Get
            Set(ByVal Value)
                m_RegistrationName = Value
            End Set
        End Property

        Public Property ContactEmail()
            Get
                Return m_ContactEmail
            End Get
            Set(ByVal Value)
                m_ContactEmail = Value
            End Set
        End Property

        Public Property ContactPhone()
            Get
                Return m_ContactPhone
            End Get
            Set(ByVal Value)
                m_ContactPhone = Value
            End Set
        End Property

        Public Property Fax()
            Get
                Return m_Fax
            End Get
            Set(ByVal Value)
                m_Fax = Value
            End Set
        End Property

        Public Property ActivationCode()
            Get
                Return m_ActivationCode
            End Get
            Set(ByVal Value)
                m_ActivationCode = Value
            End Set
        End Property
        Public Property EncryptedSN()
            Get
                Return m_EncryptedSN
            End Get
            Set(ByVal Value)
                m_EncryptedSN = Value
            End Set
        End Property
        Public Property EncryptedActivationCode()
            Get
                Return m_EncryptedActivationCode
            End Get
            Set(ByVal Value)
                m_EncryptedActivationCode = Value
            End Set
        End Property

        Public Property SN()
            Get
                Return m_SN
            End Get
            Set(ByVal Value)
                m_SN = Value
            End Set
        End Property

        Public Property Register()
            Get
                Return m_Register
            End Get
            Set(ByVal Value)
                m_Register = Value
            End Set
        End Property

        Public Property Version()
            Get
                Return m_Version
            End Get
            Set(ByVal Value)
                m_Version = Value
            End Set
        End Property

        Public Property FailedOnlineCount()
            Get
                Return m_FailedOnlineCount
            End Get
            Set(ByVal Value)
                m_FailedOnlineCount = Value
            End Set
        End Property

    End Class
End Namespace
