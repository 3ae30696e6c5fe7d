' Stand-in for the members of System.IO.File, System.IO.Directory and System.Diagnostics.Process
' that 002 calls, compiled into 002 as source. Mono 6.8 does not read a backslash as a separator
' in them, even with MONO_IOMAP (its file streams do), so the import's Windows folder
' c:\obretor\temp\zipoutTemp fails there, and a program started as folder\expoacc.exe looks for
' its libraries in the wrong folder. These read each backslash as a separator and hand on to
' FileInfo, DirectoryInfo and the framework's Process; on Windows the path stays as it is.
Namespace Global.System.IO

    Friend NotInheritable Class File
        Public Shared Function Exists(ByVal path As String) As Boolean
            Return New FileInfo(Percorso(path)).Exists
        End Function

        Friend Shared Function Percorso(ByVal path As String) As String
            Return path.Replace("\"c, Global.System.IO.Path.DirectorySeparatorChar)
        End Function
    End Class

    Friend NotInheritable Class Directory
        Public Shared Function Exists(ByVal path As String) As Boolean
            Return New DirectoryInfo(File.Percorso(path)).Exists
        End Function

        Public Shared Sub Delete(ByVal path As String, ByVal recursive As Boolean)
            Call New DirectoryInfo(File.Percorso(path)).Delete(recursive)
        End Sub

        Public Shared Function CreateDirectory(ByVal path As String) As DirectoryInfo
            Dim cartella As New DirectoryInfo(File.Percorso(path))
            cartella.Create()
            Return cartella
        End Function

        ''' <summary>The files of the folder, each as the path given plus its name.</summary>
        Public Shared Function GetFiles(ByVal path As String) As String()
            Return New DirectoryInfo(File.Percorso(path)).GetFiles().Select(Function(f) Global.System.IO.Path.Combine(path, f.Name)).ToArray()
        End Function
    End Class

End Namespace

Namespace Global.System.Diagnostics

    Friend NotInheritable Class Process
        Private ReadOnly _processo As Object

        Private Sub New(ByVal processo As Object)
            _processo = processo
        End Sub

        Public Shared Function Start(ByVal fileName As String, ByVal arguments As String) As Process
            Dim tipo As Type = GetType(ProcessStartInfo).Assembly.GetType("System.Diagnostics.Process")
            Return New Process(tipo.GetMethod("Start", New Type() {GetType(String), GetType(String)}).Invoke(Nothing, New Object() {Global.System.IO.File.Percorso(fileName), arguments}))
        End Function

        Public Sub WaitForExit()
            _processo.WaitForExit()
        End Sub

        Public Sub Dispose()
            _processo.Dispose()
        End Sub
    End Class

End Namespace
