Imports System
Imports System.IO
Imports System.Web.UI
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic

Public Class Encryption

	' Placeholder key material; supply the deployment's own values.
	Private Shared KEY_64() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}
	''' <summary>
	''' The key and IV are fixed and shared by both methods, so equal plaintexts always encrypt to
	''' equal Base64 text.
	''' </summary>
	Private Shared IV_64() As Byte = {8, 7, 6, 5, 4, 3, 2, 1}

	Public Shared Function Encrypt(ByVal value As String) As String
		' In VB, comparing with "" is also true for Nothing, so both Nothing and empty strings
		' return "" without touching DES; Decrypt mirrors this.
		If value = "" Then
			Return ""
		End If
		Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
		Dim ms As New MemoryStream

		Dim cs As New CryptoStream(ms, _
			  des.CreateEncryptor(KEY_64, IV_64), _
			  CryptoStreamMode.Write)

		Dim sw As New StreamWriter(cs)
		sw.Write(value)
		' The writer is flushed first so its buffered text reaches the CryptoStream;
		' FlushFinalBlock then pads and emits the last block. In the reverse order, text would be
		' lost.
		sw.Flush()
		cs.FlushFinalBlock()
		' GetBuffer can be longer than the data written, which is why the Base64 conversion below
		' is limited to ms.Length.
		ms.Flush()

		' convert back to a string
		Return Convert.ToBase64String(ms.GetBuffer(), 0, CInt(ms.Length))

	End Function

	Public Shared Function Decrypt(ByVal value As String) As String
		If value = "" Then
			Return ""
		End If

		Dim buffer As Byte()
		Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()

		' convert from string to byte array
		buffer = Convert.FromBase64String(value)

		Dim ms As New MemoryStream(buffer)

		Dim cs As New CryptoStream(ms, _
		  des.CreateDecryptor(KEY_64, IV_64), _
		  CryptoStreamMode.Read)

		' convert back to a string
		Dim sr As New StreamReader(cs)
		' The StreamReader decodes the bytes as they are decrypted by reading through the
		' CryptoStream.
		Return sr.ReadToEnd

	End Function

End Class
