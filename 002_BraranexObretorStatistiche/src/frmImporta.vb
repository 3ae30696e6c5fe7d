' Unpacks a list of password-protected archives into numbered temporary folders and imports each
' one through an external expoacc.exe process. When the form is first activated, each archive in
' FilesToProcess is unzipped into zipoutTemp plus its index. On import, each folder's
' configuration file is found and read for the practice and completion file names, and the tool is
' run once per file found. The folder index must match the list index in both passes.
Imports System.Windows.Forms
Imports BraraNex.Obretor.Common

Public Class frmImporta
    ''' <summary>
    ''' Must be set before the form is shown, since the first activation reads it.
    ''' </summary>
    Private _filesToProcess As Collections.Specialized.StringCollection
    Private _zipOutTemp As String
    Private _password As String = "ZIP_PASSWORD_PLACEHOLDER"
    Private _flagLoad As Boolean


    Property FilesToProcess() As Collections.Specialized.StringCollection
        Get
            Return _filesToProcess
        End Get
        Set(ByVal Value As Collections.Specialized.StringCollection)
            _filesToProcess = Value
        End Set
    End Property

    ''' <summary>
    ''' Unzipping happens only on the first activation after Load, because the flag is cleared at
    ''' once and later activations skip the block.
    ''' </summary>
    Private Sub frmImporta_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Dim i As Integer
        If _flagLoad Then
            _flagLoad = False
            Try
                Me.Cursor = Windows.Forms.Cursors.WaitCursor
                Me.gbxModalità.Enabled = False
                Me.btnImporta.Enabled = False
                ' For a startup path such as D:\Prog, path(0) is "D" and the target becomes
                ' D:\obretor\temp\zipoutTemp0, 1 and so on. A path with no colon leaves the whole
                ' path in path(0), so its length is over 1 and the drive falls back to "c".
                Dim path() As String = Split(Application.StartupPath, ":")
                Dim Drive As String = path(0)
                If Len(Drive) > 1 Then
                    Drive = "c"
                End If
                _zipOutTemp = Drive & ":\obretor\temp\zipoutTemp"

                'We must unzip the selected files
                For i = 0 To Me._filesToProcess.Count - 1
                    ' Deleting and recreating the folder clears files left from an earlier run, so
                    ' getFileConfig sees only this archive's contents.
                    If IO.Directory.Exists(_zipOutTemp & i.ToString) Then
                        IO.Directory.Delete(_zipOutTemp & i.ToString, True)
                    End If
                    IO.Directory.CreateDirectory(_zipOutTemp & i.ToString)
                    ZipManager.Unzip(Me._filesToProcess(i), _zipOutTemp & i.ToString, _password)
                    Application.DoEvents()
                Next
            Catch ex As Exception
                MessageBox.Show("Errore durante la scompattazione dei file da elaborare", My.Application.Info.ProductName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.Cursor = Windows.Forms.Cursors.Default
                Me.gbxModalità.Enabled = True
                Me.btnImporta.Enabled = True
            End Try
        End If
    End Sub

    Private Sub frmImporta_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        _flagLoad = True

    End Sub


    ''' <summary>
    ''' Returns the first file, in GetFiles order, whose full path before its first dot contains an
    ''' uppercase Z, or "" if none does. The match is case-sensitive under the default binary
    ''' comparison.
    ''' </summary>
    Private Function getFileConfig(cartellaSource As String) As String
        Dim nomeFileConfig As String = ""
        Dim files As String() = IO.Directory.GetFiles(cartellaSource)
        Dim appo() As String

        For Each f As String In files
            appo = Split(f, ".")
            If InStr(appo(0), "Z") > 0 Then
                'ok, abbiamo trovato il file di configurazione
                nomeFileConfig = f
                Exit For
            End If
        Next
        Return nomeFileConfig
    End Function

    ''' <summary>
    ''' The two ByRef names are reset to "" before reading, so values from a previous archive never
    ''' carry over. A missing key leaves its name empty, and Importa then skips that file.
    ''' </summary>
    Private Sub leggiConfig(nomeFileConfig As String, ByRef filePratiche As String, ByRef fileEspletamenti As String)
        Dim lineStream As IO.StreamReader = Nothing
        Dim lineIn As String
        Dim appo() As String

        Try
            lineStream = My.Computer.FileSystem.OpenTextFileReader(nomeFileConfig)
            filePratiche = ""
            fileEspletamenti = ""
            lstFiles.SelectionMode = SelectionMode.One
            Do While Not lineStream.EndOfStream
                lineIn = lineStream.ReadLine.Trim
                ' Only the text between the first and second "=" is used as the value.
                appo = Split(lineIn, "=")
                If appo(0).Trim.ToLower = "@ragionesociale" Then
                    ' Each company line adds two list entries, then selects the last one added,
                    ' the PRATICHE entry.
                    lstFiles.Items.Add(appo(1) & "    ESPLETAMENTI")
                    lstFiles.Items.Add(appo(1) & "    PRATICHE")
                    Application.DoEvents()

                    lstFiles.SelectedItem = lstFiles.Items(lstFiles.Items.Count - 1)

                End If
                If appo(0).Trim.ToLower = "@fileesp" Then
                    fileEspletamenti = appo(1).Trim
                End If
                If appo(0).Trim.ToLower = "@filepra" Then
                    filePratiche = appo(1).Trim
                End If

            Loop

        Finally
            ' The reader is closed even when reading fails, and the exception still reaches
            ' Importa's handler, which ends the whole import.
            If Not lineStream Is Nothing Then
                lineStream.Close()
                lineStream.Dispose()
            End If
        End Try
    End Sub

    Private Sub LanciaExpoAcc(fileSource As String, fileConfig As String, tipoEsportazione As String, tipoArchivio As String)
        Dim pathExpoAcc As String
        pathExpoAcc = Application.StartupPath & "\expoacc.exe"
        ' The argument order is archive type, quoted source, mode and quoted config. WaitForExit
        ' blocks the UI thread until the tool ends, so archives are processed one after another.
        Dim p As Process = _
           Process.Start(pathExpoAcc, tipoArchivio & " " & QuotaArgomento(fileSource) & " " & tipoEsportazione & " " & QuotaArgomento(fileConfig))
        p.WaitForExit()
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Quotes one argument using the Windows command-line parsing rules. Backslashes are doubled
    ''' before a quote or at the end, and stay single elsewhere. For example, C:\a b\ becomes "C:\a
    ''' b\\" and x"y becomes "x\"y".
    ''' </summary>
    Private Shared Function QuotaArgomento(arg As String) As String
        Dim sb As New System.Text.StringBuilder("""")
        Dim backslashes As Integer = 0
        For Each c As Char In arg
            If c = "\"c Then
                backslashes += 1
            ElseIf c = """"c Then
                sb.Append("\"c, backslashes * 2 + 1).Append(c)
                backslashes = 0
            Else
                sb.Append("\"c, backslashes).Append(c)
                backslashes = 0
            End If
        Next
        sb.Append("\"c, backslashes * 2).Append(""""c)
        Return sb.ToString()
    End Function

    Public Sub Importa(ByVal Azzera As Boolean, ByVal visibile As Boolean)
        Dim nomeFileConfig As String
        Dim nomeFilePratiche As String = ""
        Dim nomeFileEspletamenti As String = ""
        Dim modalita As String
        Dim idArchivio As Integer
        Try
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            For idArchivio = 0 To _filesToProcess.Count - 1
                ' When resetting, only the first archive runs in mode "s", and every later one
                ' runs in "i", so the later archives add to the first.
                If Azzera And idArchivio = 0 Then
                    modalita = "s"
                Else
                    modalita = "i"
                End If
                nomeFileConfig = getFileConfig(_zipOutTemp & idArchivio.ToString)
                If nomeFileConfig = "" Then
                    MessageBox.Show("Nessun file di configurazione presenti nell'archivio " & _filesToProcess(idArchivio), _
                                    My.Application.Info.ProductName, _
                               MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    leggiConfig(nomeFileConfig, nomeFilePratiche, nomeFileEspletamenti)
                    ' The practice file is always run before the completion file for the same
                    ' archive.
                    If nomeFilePratiche <> "" AndAlso IO.File.Exists(_zipOutTemp & idArchivio.ToString & "\" & nomeFilePratiche) Then
                        LanciaExpoAcc(_zipOutTemp & idArchivio.ToString & "\" & nomeFilePratiche, nomeFileConfig, modalita, "PRA")
                    End If
                    Application.DoEvents()
                    If nomeFileEspletamenti <> "" AndAlso IO.File.Exists(_zipOutTemp & idArchivio.ToString & "\" & nomeFileEspletamenti) Then
                        LanciaExpoAcc(_zipOutTemp & idArchivio.ToString & "\" & nomeFileEspletamenti, nomeFileConfig, modalita, "ESP")
                    End If
                End If
            Next
            ' The completion message appears only when visibile is False; the button passes True.
            ' An error is always shown.
            If Not visibile Then
                MessageBox.Show("Esportazione terminata!", My.Application.Info.ProductName, _
                               MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, My.Application.Info.ProductName & " - Importa", _
                       MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            Me.Cursor = Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub btnImporta_Click(sender As Object, e As System.EventArgs) Handles btnImporta.Click
        Dim Azzera As Boolean = rbtAzzera.Checked

        ' The reset choice comes from the radio button, and visibile is always True here.
        Importa(Azzera, True)
    End Sub
End Class
