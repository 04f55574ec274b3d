Imports System
Imports System.Text
Imports System.Security.Cryptography

Namespace Security
''' <summary>
''' Wraps Rijndael encryption of strings into uppercase hex text, a reversible digit-to-character
''' substitution, and a CRC hash rendered as hex. Every text-to-byte conversion uses
''' Encoding.Default, so encryption and decryption need the same system code page for text to
''' round-trip.
''' </summary>
Public Class Cryptor

	Private Shared m_Key As Byte() = Encoding.Default.GetBytes("PLACEHOLDER_KEY_")
	Private Shared m_IV As Byte() = Encoding.Default.GetBytes("PLACEHOLDER_IV__")
	''' <summary>
	''' One shared RijndaelManaged, with its default mode and padding, creates the transforms in
	''' this class. Shared initialisers run in declaration order, so m_Key and m_IV are set before
	''' the transforms below are built.
	''' </summary>
	Private Shared m_Des As RijndaelManaged = New RijndaelManaged
	''' <summary>
	''' These shared transforms are reused on every call to Encrypt(String) and Decrypt(String).
	''' Each call goes through TransformFinalBlock, which processes the whole input at once.
	''' </summary>
	Private Shared m_Enc As ICryptoTransform = m_Des.CreateEncryptor(m_Key, m_IV)
	Private Shared m_Dec As ICryptoTransform = m_Des.CreateDecryptor(m_Key, m_IV)

	''' <summary>
	''' Encrypts with the class key and returns hex, two characters per cipher byte, which
	''' Decrypt(String) accepts back.
	''' </summary>
	Public Shared Function Encrypt(ByVal str As String) As String
        Return Encrypt(m_Enc, str)
    End Function

	Public Shared Function Decrypt(ByVal str As String) As String
        Return Decrypt(m_Dec, str)
    End Function

	''' <summary>
	''' To128BitKey brings the caller key to 16 characters, while the IV stays the class IV. A new
	''' transform is built per call, and Decrypt(key, str) needs the same key text to reverse the
	''' result.
	''' </summary>
	Public Shared Function Encrypt(ByVal key As String, ByVal str As String) As String
		Dim bKey As Byte() = Encoding.Default.GetBytes(To128BitKey(key))
		Dim enc As ICryptoTransform = m_Des.CreateEncryptor(bKey, m_IV)

		Return Encrypt(enc, str)
	End Function

	Public Shared Function Decrypt(ByVal key As String, ByVal str As String) As String
		Dim bKey As Byte() = Encoding.Default.GetBytes(To128BitKey(key))
		Dim dec As ICryptoTransform = m_Des.CreateDecryptor(bKey, m_IV)

		Return Decrypt(dec, str)
	End Function

	''' <summary>
	''' Predicts the hex length Encrypt returns for textLength input bytes. The +1 is there because
	''' the default padding always adds at least one byte, so a full block gains a whole extra
	''' block; the 2 is for two hex characters per byte. With 16-byte blocks, 15 gives ceil(16/16)=1
	''' block and 32 characters, while 16 gives ceil(17/16)=2 blocks and 64 characters.
	''' </summary>
	Public Shared Function GetEncryptedLength(ByVal textLength As Integer) As Integer
		Dim blockNumber As Integer = CType(Math.Ceiling((textLength + 1) / m_Dec.OutputBlockSize), Integer)
		Dim encryptedLength As Integer = 2 * m_Dec.OutputBlockSize * blockNumber
		Return encryptedLength
	End Function

	''' <summary>
	''' Converts text to Encoding.Default bytes, encrypts them in one TransformFinalBlock call, then
	''' renders hex through SecurityUtility.ToHexString.
	''' </summary>
	Private Shared Function Encrypt(ByVal enc As ICryptoTransform, ByVal str As String) As String
		Dim bStr As Byte() = Encoding.Default.GetBytes(str)
		Return SecurityUtility.ToHexString(enc.TransformFinalBlock(bStr, 0, bStr.Length))
	End Function

	''' <summary>
	''' Reverses the private Encrypt: hex pairs become bytes, one TransformFinalBlock decrypts them
	''' and strips the padding, and Encoding.Default decodes the result.
	''' </summary>
	Private Shared Function Decrypt(ByVal dec As ICryptoTransform, ByVal str As String) As String
		Dim bStr As Byte() = SecurityUtility.ToBytesFromHexString(str)
		Return Encoding.Default.GetString(dec.TransformFinalBlock(bStr, 0, bStr.Length))
	End Function

	''' <summary>
	''' Pads short keys with underscores or cuts long ones to their first 16 characters. For
	''' example, "abc" becomes "abc" plus 13 underscores, and any keys sharing their first 16
	''' characters act alike.
	''' </summary>
	Public Shared Function To128BitKey(ByVal key As String) As String
		If key.Length <= 16 Then
			Dim tmp As StringBuilder = New StringBuilder(key)
			While tmp.Length < 16
				tmp.Append("_")
			End While
			Return tmp.ToString
		Else
			Return key.Substring(0, 16)
		End If

	End Function

	''' <summary>
	''' Replaces each digit of the trimmed input with its substitute from MapNumber and lets other
	''' characters pass through, so " 102 " becomes "UX=". Any exception is swallowed and the text
	''' built so far is returned, so a Nothing input yields an empty string.
	''' </summary>
	Public Shared Function MapNumberToStirng(ByVal strNumber As String) As String
		Dim intCounter As Integer
		Dim strReplacedString As String

		strReplacedString = ""

		Try
			strNumber = strNumber.Trim()
			strReplacedString = ""
			For intCounter = 0 To strNumber.Length - 1
				' Chars returns a Char, which widens to the String parameter of MapNumber.
				strReplacedString = strReplacedString & MapNumber(strNumber.Chars(intCounter))
			Next intCounter
		Catch ex As Exception

		End Try

		Return strReplacedString
	End Function

	''' <summary>
	''' Each digit has its own substitute, and MapString holds the exact inverse table, so digit
	''' strings round-trip. A non-digit that is itself a substitute, such as X, passes through here
	''' unchanged and becomes 0 on the way back.
	''' </summary>
	Private Shared Function MapNumber(ByVal strString As String) As String
		Select Case strString
			Case "0"
				Return "X"
			Case "1"
				Return "U"
			Case "2"
				Return "="
			Case "3"
				Return "Y"
			Case "4"
				Return "B"
			Case "5"
				Return "V"
			Case "6"
				Return "E"
			Case "7"
				Return "Z"
			Case "8"
				Return ">"
			Case "9"
				Return "Q"
			Case Else
				Return strString
		End Select
	End Function

	''' <summary>
	''' Inverse of MapNumberToStirng, so "UX=" becomes "102", with the same trimming and
	''' swallowed-exception behaviour.
	''' </summary>
	Public Shared Function MapStringToNumber(ByVal strInput As String) As String
		Dim intCounter As Integer
		Dim strReturnNumber As String

		strReturnNumber = ""

		Try
			strInput = strInput.Trim()
			strReturnNumber = ""
			For intCounter = 0 To strInput.Length - 1
				strReturnNumber = strReturnNumber + MapString(strInput.Chars(intCounter))
			Next intCounter
		Catch ex As Exception

		End Try

		Return strReturnNumber
	End Function

	Private Shared Function MapString(ByVal strString As String) As String
		Select Case strString
			Case "X"
				Return "0"
			Case "U"
				Return "1"
			Case "="
				Return "2"
			Case "Y"
				Return "3"
			Case "B"
				Return "4"
			Case "V"
				Return "5"
			Case "E"
				Return "6"
			Case "Z"
				Return "7"
			Case ">"
				Return "8"
			Case "Q"
				Return "9"
			Case Else
				Return strString
		End Select
	End Function

	''' <summary>
	''' CRC32 yields four bytes, so the result is always eight hex characters. A new hasher per call
	''' carries no state between calls.
	''' </summary>
	Public Shared Function GenerateHash(ByVal input As String) As String
		Dim bInput As Byte() = Encoding.Default.GetBytes(input)
		Dim hash As HashAlgorithm = New CRC32
		Return SecurityUtility.ToHexString(hash.ComputeHash(bInput))
	End Function

End Class


''' <summary>
''' HashAlgorithm subclass computing a table-driven CRC over the bytes fed through HashCore. The
''' field result holds the running register between blocks.
''' </summary>
Friend Class CRC32
	Inherits HashAlgorithm

	''' <summary>
	''' &amp;HFFFFFFFF is -1 as Int32, with all 32 bits set. This is the register's starting value,
	''' and Initialize restores it.
	''' </summary>
	Private result As Int32 = &HFFFFFFFF
	''' <summary>
	''' Holds 256 entries, one for each possible index value built in HashCore.
	''' </summary>
	Private crcLookup As Int32() = {&H0, &H77073096, &HEE0E612C, &H990951BA, &H76DC419, &H706AF48F, &HE963A535, &H9E6495A3, &HEDB8832, &H79DCB8A4, &HE0D5E91E, &H97D2D988, &H9B64C2B, &H7EB17CBD, &HE7B82D07, &H90BF1D91, &H1DB71064, &H6AB020F2, &HF3B97148, &H84BE41DE, &H1ADAD47D, &H6DDDE4EB, &HF4D4B551, &H83D385C7, &H136C9856, &H646BA8C0, &HFD62F97A, &H8A65C9EC, &H14015C4F, &H63066CD9, &HFA0F3D63, &H8D080DF5, &H3B6E20C8, &H4C69105E, &HD56041E4, &HA2677172, &H3C03E4D1, &H4B04D447, &HD20D85FD, &HA50AB56B, &H35B5A8FA, &H42B2986C, &HDBBBC9D6, &HACBCF940, &H32D86CE3, &H45DF5C75, &HDCD60DCF, &HABD13D59, &H26D930AC, &H51DE003A, &HC8D75180, &HBFD06116, &H21B4F4B5, &H56B3C423, &HCFBA9599, &HB8BDA50F, &H2802B89E, &H5F058808, &HC60CD9B2, &HB10BE924, &H2F6F7C87, &H58684C11, &HC1611DAB, &HB6662D3D, &H76DC4190, &H1DB7106, &H98D220BC, &HEFD5102A, &H71B18589, &H6B6B51F, &H9FBFE4A5, &HE8B8D433, &H7807C9A2, &HF00F934, &H9609A88E, &HE10E9818, &H7F6A0DBB, &H86D3D2D, &H91646C97, &HE6635C01, &H6B6B51F4, &H1C6C6162, &H856530D8, &HF262004E, &H6C0695ED, &H1B01A57B, &H8208F4C1, &HF50FC457, &H65B0D9C6, &H12B7E950, &H8BBEB8EA, &HFCB9887C, &H62DD1DDF, &H15DA2D49, &H8CD37CF3, &HFBD44C65, &H4DB26158, &H3AB551CE, &HA3BC0074, &HD4BB30E2, &H4ADFA541, &H3DD895D7, &HA4D1C46D, &HD3D6F4FB, &H4369E96A, &H346ED9FC, &HAD678846, &HDA60B8D0, &H44042D73, &H33031DE5, &HAA0A4C5F, &HDD0D7CC9, &H5005713C, &H270241AA, &HBE0B1010, &HC90C2086, &H5768B525, &H206F85B3, &HB966D409, &HCE61E49F, &H5EDEF90E, &H29D9C998, &HB0D09822, &HC7D7A8B4, &H59B33D17, &H2EB40D81, &HB7BD5C3B, &HC0BA6CAD, &HEDB88320, &H9ABFB3B6, &H3B6E20C, &H74B1D29A, &HEAD54739, &H9DD277AF, &H4DB2615, &H73DC1683, &HE3630B12, &H94643B84, &HD6D6A3E, &H7A6A5AA8, &HE40ECF0B, &H9309FF9D, &HA00AE27, &H7D079EB1, &HF00F9344, &H8708A3D2, &H1E01F268, &H6906C2FE, &HF762575D, &H806567CB, &H196C3671, &H6E6B06E7, &HFED41B76, &H89D32BE0, &H10DA7A5A, &H67DD4ACC, &HF9B9DF6F, &H8EBEEFF9, &H17B7BE43, &H60B08ED5, &HD6D6A3E8, &HA1D1937E, &H38D8C2C4, &H4FDFF252, &HD1BB67F1, &HA6BC5767, &H3FB506DD, &H48B2364B, &HD80D2BDA, &HAF0A1B4C, &H36034AF6, &H41047A60, &HDF60EFC3, &HA867DF55, &H316E8EEF, &H4669BE79, &HCB61B38C, &HBC66831A, &H256FD2A0, &H5268E236, &HCC0C7795, &HBB0B4703, &H220216B9, &H5505262F, &HC5BA3BBE, &HB2BD0B28, &H2BB45A92, &H5CB36A04, &HC2D7FFA7, &HB5D0CF31, &H2CD99E8B, &H5BDEAE1D, &H9B64C2B0, &HEC63F226, &H756AA39C, &H26D930A, &H9C0906A9, &HEB0E363F, &H72076785, &H5005713, &H95BF4A82, &HE2B87A14, &H7BB12BAE, &HCB61B38, &H92D28E9B, &HE5D5BE0D, &H7CDCEFB7, &HBDBDF21, &H86D3D2D4, &HF1D4E242, &H68DDB3F8, &H1FDA836E, &H81BE16CD, &HF6B9265B, &H6FB077E1, &H18B74777, &H88085AE6, &HFF0F6A70, &H66063BCA, &H11010B5C, &H8F659EFF, &HF862AE69, &H616BFFD3, &H166CCF45, &HA00AE278, &HD70DD2EE, &H4E048354, &H3903B3C2, &HA7672661, &HD06016F7, &H4969474D, &H3E6E77DB, &HAED16A4A, &HD9D65ADC, &H40DF0B66, &H37D83BF0, &HA9BCAE53, &HDEBB9EC5, &H47B2CF7F, &H30B5FFE9, &HBDBDF21C, &HCABAC28A, &H53B39330, &H24B4A3A6, &HBAD03605, &HCDD70693, &H54DE5729, &H23D967BF, &HB3667A2E, &HC4614AB8, &H5D681B02, &H2A6F2B94, &HB40BBE37, &HC30C8EA1, &H5A05DF1B, &H2D02EF8D}

#Region "Overriden methods"
	Protected Overrides Sub HashCore(ByVal array() As Byte, ByVal ibStart As Integer, ByVal cbSize As Integer)
		Dim lookupIndex As Integer
		For i As Integer = ibStart To ibStart + cbSize - 1
			' The low register byte XORed with the input byte gives an index from 0 to 255 into
			' crcLookup.
			lookupIndex = (result And &HFF) Xor array(i)
			' Clearing the low byte first makes the integer division exact, which acts as an
			' arithmetic shift right by 8. The final mask then clears the top byte so the sign bit
			' does not spread, giving a logical shift.
			result = ((result And &HFFFFFF00) \ &H100) And &HFFFFFF 'shift out the low 8 bits of the result that were used
			result = result Xor crcLookup(lookupIndex) 'And XOR with value from table
		Next
	End Sub

	Protected Overrides Function HashFinal() As Byte()
		' The register is complemented and its bytes reversed. On little-endian machines
		' BitConverter gives the low byte first, so after the reversal the high byte comes first
		' and ToHexString prints the value in normal order.
		Dim hashBuffer As Byte() = BitConverter.GetBytes(Not result)
		Array.Reverse(hashBuffer)
		Return hashBuffer
	End Function

	Public Overrides Sub Initialize()
		result = &HFFFFFFFF
	End Sub

	''' <summary>
	''' Reports the current register with the same complement and reversal as HashFinal, so it
	''' reflects the bytes fed since the last Initialize.
	''' </summary>
	Public Overrides ReadOnly Property Hash() As Byte()
		Get
			Dim hashBuffer As Byte() = BitConverter.GetBytes(Not result)
			Array.Reverse(hashBuffer)
			Return hashBuffer
		End Get
	End Property
#End Region

End Class
End Namespace
