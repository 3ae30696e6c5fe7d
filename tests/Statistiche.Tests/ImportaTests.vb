Imports System.IO
Imports System.Reflection
Imports Braranex.Obretor.Statistiche
Imports ICSharpCode.SharpZipLib.Zip

' frmImporta as the main window opens it: it unzips the network archives and runs expoacc.exe of
' the program's folder (in-process, the runner's folder) for the files each configuration names.
Public Class ImportaTests
    Implements IDisposable

    ''' <summary>
    ''' These files are copied into StartupPath because frmImporta runs expoacc.exe from the
    ''' program's folder.
    ''' </summary>
    Private ReadOnly programmi() As String = {"expoacc.exe", "DAO.dll", "Jet.dll"}
    Private ReadOnly messaggi As New List(Of String)
    ''' <summary>
    ''' The timer is enabled from construction, so it ticks whenever the message loop runs during a
    ''' test, including inside the import's dialogs.
    ''' </summary>
    Private WithEvents chiudiMessaggi As New Timer With {.Interval = 200, .Enabled = True}

    Public Sub New()
        For Each p As String In programmi
            File.Copy(Path.Combine(Cartella, p), Path.Combine(Application.StartupPath, p), True)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        chiudiMessaggi.Dispose()
        For Each p As String In programmi.Concat(New String() {"PRA1.mdb", "ESP1.mdb"})
            File.Delete(Path.Combine(Application.StartupPath, p))
        Next
    End Sub

    ''' <summary>Closes the message boxes the import shows, keeping their text.</summary>
    Private Sub chiudiMessaggi_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles chiudiMessaggi.Tick
        ' The open forms are copied to a list first, because closing a form changes
        ' Application.OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Only forms that have a private msgbox_text field are treated as message boxes and
            ' closed.
            Dim testo As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If testo IsNot Nothing Then
                messaggi.Add(CStr(testo.GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Private Function Zip(ByVal ragioneSociale As String, ByVal cliente As String) As String
        Dim cartellaDati As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(cartellaDati)
        ' An empty ragioneSociale leaves CONFIGZ.txt out, which sets up the missing-configuration
        ' case.
        If ragioneSociale <> "" Then File.WriteAllLines(Path.Combine(cartellaDati, "CONFIGZ.txt"), New String() {"@ragionesociale=" & ragioneSociale, "@filepra=pra.txt", "@fileesp=esp.txt"})
        File.WriteAllLines(Path.Combine(cartellaDati, "pra.txt"), New String() {"A" & vbTab & "A", "Cliente" & vbTab & "Zona", cliente & vbTab & "N"})
        File.WriteAllLines(Path.Combine(cartellaDati, "esp.txt"), New String() {"A" & vbTab & "A" & vbTab & "A" & vbTab & "A", "Codice Cliente" & vbTab & "Voucher" & vbTab & "Cat VO" & vbTab & "Zona VO", cliente & vbTab & "v" & vbTab & "c" & vbTab & "z"})
        Dim archivio As String = cartellaDati & ".zip"
        Dim fz As New FastZip With {.Password = "ZIP_PASSWORD_PLACEHOLDER"}
        ' Only the files at the top of the data folder go into the zip, with no recursion and no
        ' name filter.
        fz.CreateZip(archivio, cartellaDati, False, "")
        Return archivio
    End Function

    Private Function Importa(ByVal azzera As Boolean, ByVal ParamArray archivi() As String) As ListBox
        Dim files As New Collections.Specialized.StringCollection()
        files.AddRange(archivi)
        Dim finestra As New frmImporta With {.FilesToProcess = files}
        finestra.Show()
        ' Without a window manager under Xvfb no window is activated: raise it as one would.
        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(finestra, New Object() {EventArgs.Empty})
        Application.DoEvents()
        ' rbtAzzera replaces the archives; rbtAggiungi adds to them.
        Trova(Of RadioButton)(finestra, If(azzera, "rbtAzzera", "rbtAggiungi")).Checked = True
        Trova(Of Button)(finestra, "btnImporta").PerformClick()
        Return Trova(Of ListBox)(finestra, "lstFiles")
    End Function

    Private Function Righe(ByVal archivio As String) As Integer
        Dim dt As DataTable = AccessManager.GetTable(Path.Combine(Application.StartupPath, archivio), "SELECT * FROM OBRETOR")
        Return dt.Rows.Count
    End Function

    <Fact>
    Public Sub ImportaAzzeraPoiAggiunge()
        RegistraOleDb()
        Dim lista As ListBox = Importa(True, Zip("Agenzia Uno", "Rossi"))
        ' The list shows one entry per archive kind, each starting with the ragione sociale read
        ' from CONFIGZ.txt.
        Assert.Equal(New String() {"Agenzia Uno    ESPLETAMENTI", "Agenzia Uno    PRATICHE"}, lista.Items.Cast(Of String)().ToArray())
        Assert.Equal(1, Righe("PRA1.mdb"))
        Assert.Equal(1, Righe("ESP1.mdb"))
        ' Adding a second zip with a new client raises each archive from 1 row to 2.
        Importa(False, Zip("Agenzia Due", "Bianchi"))
        Assert.Equal(2, Righe("PRA1.mdb"))
        Assert.Equal(2, Righe("ESP1.mdb"))
        ' A successful import shows no message box.
        Assert.Empty(messaggi)
    End Sub

    <Fact>
    Public Sub ArchivioSenzaConfigurazioneODanneggiato()
        Importa(True, Zip("", "Rossi"))
        ' DoEvents lets the timer close the message box left by the first import before the next
        ' one starts.
        Application.DoEvents()
        Dim danneggiato As String = Path.GetTempFileName()
        File.WriteAllText(danneggiato, "non è uno zip")
        Importa(True, danneggiato)
        Assert.Contains(messaggi, Function(m) m.StartsWith("Nessun file di configurazione presenti nell'archivio "))
        Assert.Contains("Errore durante la scompattazione dei file da elaborare", messaggi)
        ' Without expoacc.exe in StartupPath, starting the process fails, and its error text
        ' reaches a message box.
        File.Delete(Path.Combine(Application.StartupPath, "expoacc.exe"))
        Importa(True, Zip("Agenzia Tre", "Verdi"))
        Assert.Contains(messaggi, Function(m) m.Contains("Cannot find the specified file"))
    End Sub

End Class
