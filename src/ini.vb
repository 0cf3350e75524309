' Reads and writes two "Config" settings in JT65toNordarex.ini under strPath through the Windows
' ANSI private-profile API, with ini_read using the same section and keys that ini_write stores.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module ini

	'ini control by API as same as vba

	Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
	Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

	Public Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
		Dim bufLen As Integer
		Dim RetStr As String

		bufLen = 255
		' Space fills a 255-character buffer for the API to write into, so longer values come back
		' truncated.
		RetStr = Space(bufLen)
		GetPrivateProfileString(ApName, KeyName, Defaults, RetStr, Len(RetStr), Filename)

		' The API ends the text with Chr(0), so the value is everything before the first one;
		' "abc" plus the terminator yields "abc".
		GetIni = Left(RetStr, InStr(RetStr, Chr(0)) - 1)
	End Function

	Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, ByVal Filename As String)
		Dim CBack As Integer

		CBack = WritePrivateProfileString(ApName, KeyName, Param, Filename)
	End Sub

	Sub ini_write()
		PutIni("Config", "ver", ver, strPath & "JT65toNordarex.ini")
		PutIni("Config", "hamlog_hdb_path", Hamlog_hdb_path, strPath & "JT65toNordarex.ini")
	End Sub

	Sub ini_read()
		' The stored version goes to get_ver and leaves ver unchanged; a missing key yields an
		' empty string.
		get_ver = GetIni("Config", "ver", "", strPath & "JT65toNordarex.ini")
		Hamlog_hdb_path = GetIni("Config", "hamlog_hdb_path", "", strPath & "JT65toNordarex.ini")
	End Sub
End Module
