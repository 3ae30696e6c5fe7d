Imports ICSharpCode.SharpZipLib.Zip

Public Class ZipManager

    ''' <summary>
    ''' Extracts a password-protected zip archive into the folder. A damaged archive or a wrong
    ''' password throws.
    ''' </summary>
    Public Shared Sub Unzip(ByVal zipFile As String, ByVal folder As String, ByVal password As String)
        Dim zip As New FastZip()
        zip.Password = password
        zip.ExtractZip(zipFile, folder, Nothing)
    End Sub

End Class
