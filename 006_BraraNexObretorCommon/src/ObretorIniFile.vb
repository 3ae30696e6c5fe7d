' Reads and writes single INI file values through the kernel32 profile functions; reads fall back
' to an empty string, while failed writes throw.
Imports System.Runtime.InteropServices

Public Class ObretorIniFile


#Region "API"
#Region "Dichiarazione funzioni API"
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32.dll" (ByVal lpApplicationName As String, _
 ByVal lpKeyName As String, ByVal lpDefault As String, _
 ByVal lpReturnedString As String, ByVal nSize As Int32, _
 ByVal lpFileName As String) As Int32

    Private Declare Auto Function WritePrivateProfileString Lib "kernel32.dll" ( _
ByVal lpApplicationName As String, ByVal lpKeyName As String, _
ByVal lpString As String, ByVal lpFileName As String) As Int32


#End Region

#End Region


#Region "Funzioni pubbliche"

    Public Shared Function Leggi(ByVal Sez As String, ByVal Key As String, ByVal File As String) As String
        Dim r As Integer
        Dim tmp As String
        tmp = New String(" "c, 255)
        ' The API copies at most 254 characters plus a terminating null into tmp and returns the
        ' count copied, so longer values come back truncated.
        r = GetPrivateProfileString(Sez, Key, "", tmp, 255, File)
        ' A missing key yields the empty default and r = 0, so Left returns an empty string rather
        ' than 255 spaces.
        Leggi = Left(tmp, r)
    End Function


    Public Shared Sub Scrivi(ByVal Sez As String, ByVal Key As String, ByVal Valore As String, ByVal File As String)
        Dim r As Integer
        r = WritePrivateProfileString(Sez, Key, Valore, File)
        ' 0 means the file could not be written, e.g. a read-only file or a missing folder.
        If r = 0 Then Throw New IO.IOException("Impossibile scrivere [" & Sez & "] " & Key & " in " & File)
    End Sub
#End Region

End Class
