Imports System.Collections
Imports System.Text
Imports System.Security
Imports System.Security.Cryptography

Namespace Security
Public Class SecurityUtility
	Protected Friend Const STR_CRYPTOR_KEY As String = "PLACEHOLDER_KEY_"
	Protected Friend Const STR_CRYPTOR_IV As String = "PLACEHOLDER_IV__"
	Public Const STR_PWD_CHARSET As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"

	''' <summary>
	''' Checks one permission against a permission byte. Zero grants nothing, and an index equal to
	''' p's numeric value grants it outright. Otherwise bit 0 means view, 1 create, 2 edit and 3
	''' delete, so 6 (binary 110) grants create and edit but not view. Any other p returns False.
	''' </summary>
	Public Shared Function IsPermitted(ByVal p As Permission, ByVal index As Byte) As Boolean

		If index = 0 Then Return False

		If CType(p, Byte) = index Then Return True

		Dim indexes(0) As Byte

		indexes(0) = index

		' A BitArray built from a byte array puts the least significant bit of the first byte at
		' position 0.
		Dim bArray As BitArray = New BitArray(indexes)

		Select Case p
			Case Permission.PERCreate
				Return bArray(1)
			Case Permission.PEREdit
				Return bArray(2)
			Case Permission.PERView
				Return bArray(0)
			Case Permission.PERDelete
				Return bArray(3)
		End Select

		Return False

	End Function

	''' <summary>
	''' ORs the bits of every byte into one 8-bit set, and an empty array gives all False. For
	''' example, {1, 4} sets bits 0 and 2, which ToByte turns into 5.
	''' </summary>
	Public Shared Function CombinePermission(ByVal indexes() As Byte) As BitArray
		Dim result As BitArray = New BitArray(8)
		Dim bArray As BitArray
		Dim bytes(0) As Byte
		For i As Integer = 0 To indexes.Length - 1
			bytes(0) = indexes(i)
			bArray = New BitArray(bytes)
			result = result.Or(bArray)
		Next
		Return result
	End Function

	Public Shared Function CombinePermissionByte(ByVal indexes() As Byte) As Byte
		Return ToByte(CombinePermission(indexes))
	End Function

	Public Shared Function ToByte(ByVal bArray As BitArray) As Byte
		Dim result As Byte

		' Reads at most the first 8 bits, with bit i adding 2^i, so the sum stays within 0 to 255.
		For i As Integer = 0 To Math.Min(bArray.Length - 1, 7)
			If bArray.Get(i) Then result += Math.Pow(2, i)
		Next

		Return result
	End Function

	''' <summary>
	''' Greedy subtraction from the highest power of two writes the most significant bit first, so 5
	''' becomes "00000101".
	''' </summary>
	Public Shared Function ToBinaryString(ByVal b As Byte) As String
		Dim binaryResult As Char() = "00000000".ToCharArray()
		Dim tmp As Byte = b
		Dim base As Integer

		For i As Integer = 7 To 0 Step -1
			base = Math.Pow(2, i)
			If base <= tmp Then
				binaryResult(Math.Abs(i - 7)) = "1"c
				tmp -= base
			End If
		Next

		Return New String(binaryResult)
	End Function

	''' <summary>
	''' The rightmost character becomes bit 0, matching ToBinaryString's order. Any character other
	''' than '1' leaves its bit False.
	''' </summary>
	Public Shared Function ToBitArray(ByVal binaryStr As String) As BitArray
		Dim result As BitArray = New BitArray(binaryStr.Length)
		Dim tmp As Char() = binaryStr.ToCharArray()
		For i As Integer = binaryStr.Length - 1 To 0 Step -1
			If tmp(Math.Abs(i - binaryStr.Length + 1)).Equals("1"c) Then
				result.Set(i, True)
			End If
		Next
		Return result
	End Function

	''' <summary>
	''' Hex drops leading zeros and uses upper case, so single-digit values get a 0 prefix: {10,
	''' 255} becomes "0AFF".
	''' </summary>
	Public Shared Function ToHexString(ByVal bytes() As Byte) As String
		Dim result As StringBuilder = New StringBuilder
		Dim tmp As String
		For i As Integer = 0 To bytes.Length - 1
			tmp = Hex(bytes(i))
			If tmp.Length < 2 Then
				result.Append("0")
			End If
			result.Append(tmp)
		Next
		Return result.ToString()
	End Function

	''' <summary>
	''' Reads two characters per byte. An odd trailing character is ignored, and a non-hex pair
	''' makes Byte.Parse throw.
	''' </summary>
	Public Shared Function ToBytesFromHexString(ByVal str As String) As Byte()
		Dim byteSet As ArrayList = New ArrayList
		Dim s As String
		For i As Integer = 0 To str.Length - 2 Step 2
			s = str.Substring(i, 2)
			byteSet.Add(Byte.Parse(s, System.Globalization.NumberStyles.AllowHexSpecifier))
		Next
		Return CType(byteSet.ToArray(GetType(Byte)), Byte())
	End Function

	Public Shared Function Randomize(ByVal length As Integer) As String
		Return Randomize(STR_PWD_CHARSET, length)
	End Function

	''' <summary>
	''' Each character takes four bytes from the cryptographic generator, read as an unsigned
	''' integer and reduced modulo charSet.Length. A length of zero or less returns an empty string,
	''' and an empty charSet makes the Mod throw.
	''' </summary>
	Public Shared Function Randomize(ByVal charSet As String, ByVal length As Integer) As String
		Dim result As StringBuilder = New StringBuilder
		Dim rng As RandomNumberGenerator = RandomNumberGenerator.Create()
		Dim buffer(3) As Byte
		Dim index As Integer
		For i As Integer = 0 To length - 1
			rng.GetBytes(buffer)
			index = CInt(BitConverter.ToUInt32(buffer, 0) Mod CUInt(charSet.Length))
			result.Append(charSet(index))
		Next
		Return result.ToString
	End Function

	Public Shared Function ToInt(ByVal b As Boolean) As Integer
		If b Then Return 1 Else Return 0
	End Function
End Class
End Namespace
