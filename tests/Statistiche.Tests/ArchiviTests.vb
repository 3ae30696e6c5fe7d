Imports System.IO
Imports System.Reflection
Imports Braranex.Obretor.Statistiche

' Statistiche reading archives that expoacc wrote, through the Jet OLE DB stand-in, registered as
' the host registers it. Run in-process, the program's folder (StartupPath) is the runner's.
Public Class ArchiviTests
    Implements IDisposable

    ''' <summary>
    ''' This list holds the archives made during the current test; Dispose deletes them.
    ''' </summary>
    Private ReadOnly archivi As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the OLE DB registration runs before every
    ''' test.
    ''' </summary>
    Public Sub New()
        RegistraOleDb()
    End Sub

    ''' <summary>Makes the archive beside the program, to be deleted after the test.</summary>
    Private Function Archivio(ByVal tipo As String, ByVal ParamArray righe() As String) As String
        ' Finestre.Archivio runs expoacc and copies the archive into Application.StartupPath,
        ' where the program looks for it.
        Dim destinazione As String = Finestre.Archivio(tipo, righe)
        archivi.Add(destinazione)
        Return destinazione
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each a As String In archivi
            File.Delete(a)
        Next
    End Sub

    ''' <summary>Presses the search button of selector n; returns the listed rows and picks the row at riga (below 0: closes the list without a choice).</summary>
    Private Function Cerca(ByVal finestra As Form, ByVal n As Integer, ByVal filtro As String, ByVal testo As String, ByVal riga As Integer) As List(Of String)
        Dim righe As New List(Of String)
        Dim selettore As DG_ControlloFiltro = Trova(Of DG_ControlloFiltro)(finestra, "DG_ControlloFiltro" & n)
        selettore.DG_Cmb_Filtro.SelectedItem = filtro
        selettore.DG_TextFiltro1.DG_Text.Text = testo
        ' A Windows Forms timer ticks on the UI thread through the message loop. It is started
        ' before the click, so it can act while the list window opened by the click is being
        ' shown.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim lista As GrigliaReport = Nothing
                                   ' When several open forms hold a GrigliaReport, the last one
                                   ' found is used.
                                   For Each f As Form In Application.OpenForms
                                       If f.Controls.OfType(Of GrigliaReport)().Any() Then lista = f.Controls.OfType(Of GrigliaReport)().First()
                                   Next
                                   ' Until the list window exists, the tick does nothing and waits
                                   ' for the next one.
                                   If lista Is Nothing Then Return
                                   ' The timer stops before anything else so the handler does not
                                   ' run a second time while it closes or picks from the list.
                                   timer.Stop()
                                   For Each r As DataGridViewRow In lista.Rows
                                       ' Each row is recorded as its cell values joined with "|".
                                       righe.Add(String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value))))
                                   Next
                                   ' A negative riga closes the list without a choice.
                                   If riga < 0 Then lista.FindForm().Close() : Return
                                   ' OnCellClick is protected, so it is invoked by reflection with
                                   ' column 0 and row riga, as a user's click on that cell would
                                   ' be.
                                   GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance) _
                                       .Invoke(lista, New Object() {New DataGridViewCellEventArgs(0, riga)})
                               End Sub
        timer.Start()
        Trova(Of Button)(selettore.DG_TextFiltro1, "DG_Button").PerformClick()
        ' This stops the timer even if the list never appeared.
        timer.Stop()
        Return righe
    End Function

    <Fact>
    Public Sub ListaDeiClientiPraticheConPrefissoEScelta()
        Archivio("PRA", "A" & vbTab & "A" & vbTab & "A", "Zona" & vbTab & "Cliente" & vbTab & "Cat", "N" & vbTab & "Rossi" & vbTab & "1",
                 "S" & vbTab & "bianchi" & vbTab & "1", "N" & vbTab & "ROSSI" & vbTab & "1", "C" & vbTab & "Verdi" & vbTab & "1", "S" & vbTab & vbTab & "1")
        Dim finestra As frmReportBase = ApriReport("Database Pratiche", "ZonaProvCliente")
        ' The list holds "Valori vuoti" for the empty name, then one entry for "Rossi"/"ROSSI",
        ' with bianchi, Rossi and Verdi in case-insensitive order. Row 1 is bianchi, which ends up
        ' in the text box.
        Assert.Equal(New String() {"Valori vuoti", "bianchi", "Rossi", "Verdi"}, Cerca(finestra, 4, "Cliente", "", 1).ToArray())
        Assert.Equal("bianchi", Trova(Of DG_ControlloFiltro)(finestra, "DG_ControlloFiltro4").DG_TextFiltro1.DG_Text.Text)
        ' With "r" typed only Rossi is listed: Verdi contains an r but does not begin with one.
        Assert.Equal(New String() {"Rossi"}, Cerca(finestra, 5, "Cliente", "r", 0).ToArray())
        ' Closing the main window, the report's owner, ends the windows the test opened.
        finestra.Owner.Close()
    End Sub

    <Fact>
    Public Sub ListaConDescrizioniEspletamenti()
        Archivio("ESP", "A" & vbTab & "A" & vbTab & "A" & vbTab & "A" & vbTab & "A" & vbTab & "A",
                 "Codice Cliente" & vbTab & "Voucher" & vbTab & "Cat VO" & vbTab & "Zona VO" & vbTab & "Cat Cl" & vbTab & "descr cat cl",
                 "c1" & vbTab & "v1" & vbTab & "x" & vbTab & "y" & vbTab & "B2" & vbTab & "Business",
                 "c2" & vbTab & "v2" & vbTab & "x" & vbTab & "y" & vbTab & "A1" & vbTab & "Agenzie",
                 "c3" & vbTab & "v3" & vbTab & "x" & vbTab & "y")
        Dim finestra As frmReportBase = ApriReport("Database Espletamenti", "ZonaProvVoucher")
        ' Each code is listed beside its description. The row with no category appears as "Valori
        ' vuoti" with an empty description.
        Assert.Equal(New String() {"Valori vuoti|", "A1|Agenzie", "B2|Business"}, Cerca(finestra, 4, "Categoria cliente", "", 0).ToArray())
        finestra.Owner.Close()
    End Sub

    <Fact>
    Public Sub ListaChiusaSenzaSceltaLasciaIlTesto()
        Archivio("ESP", "A" & vbTab & "A" & vbTab & "A" & vbTab & "A" & vbTab & "A" & vbTab & "A",
                 "Codice Cliente" & vbTab & "Voucher" & vbTab & "Cat VO" & vbTab & "Zona VO" & vbTab & "Agenzia" & vbTab & "Cliente",
                 "c1" & vbTab & "v1" & vbTab & "x" & vbTab & "y" & vbTab & "AG01" & vbTab & "Rossi")
        Dim finestra As frmReportBase = ApriReport("Database Espletamenti", "ZonaProvVoucher")
        ' Picking row 0 writes the chosen agency code into the first text box.
        Cerca(finestra, 4, "Agenzia", "", 0)
        Assert.Equal("AG01", Trova(Of DG_ControlloFiltro)(finestra, "DG_ControlloFiltro4").DG_TextFiltro1.DG_Text.Text)
        ' Closing the list with -1 leaves the typed "Ros" as it was.
        Cerca(finestra, 5, "Cliente", "Ros", -1)
        Assert.Equal("Ros", Trova(Of DG_ControlloFiltro)(finestra, "DG_ControlloFiltro5").DG_TextFiltro1.DG_Text.Text)
        finestra.Owner.Close()
    End Sub

    <Fact>
    Public Sub TratteDeiBigliettiCreateUnaVolta()
        ' The header has 6 fixed columns plus 16 groups of Tr, Ta, Cl and Cmp, 70 columns in all,
        ' each typed "A".
        Dim intestazione As New List(Of String) From {"N Biglietto", "Cliente", "cod cli", "NOMINATIVO", "CMP", "AREA"}
        For n As Integer = 1 To 16
            intestazione.AddRange(New String() {"Tr" & n, "Ta" & n, "Cl" & n, "Cmp" & n})
        Next
        Dim tipi As String = String.Join(vbTab, intestazione.Select(Function(c) "A"))
        Dim riga1 As String = "001" & vbTab & "Rossi" & vbTab & "c1" & vbTab & "n" & vbTab & "AZ" & vbTab & "EU" & vbTab & "FCO" & vbTab & "LHR" & vbTab & "Y" & vbTab & "AZ" & vbTab & "LHR" & vbTab & "FCO" & vbTab & "Y" & vbTab & "BA"
        Dim riga2 As String = "002" & vbTab & "Bianchi" & vbTab & "c2" & vbTab & "n" & vbTab & "AZ" & vbTab & "EU" & vbTab & "MXP"
        Dim big As String = Archivio("BIG", tipi, String.Join(vbTab, intestazione), riga1, riga2)
        Assert.False(AccessManager.IsTablePresent(big, "Tratte"))
        ' CreaTableTratte is called twice, yet the table below holds only the three rows, so the
        ' second call adds none.
        AccessManager.CreaTableTratte(big)
        AccessManager.CreaTableTratte(big)
        ' The lookup finds "tratte" although the table was created as "Tratte".
        Assert.True(AccessManager.IsTablePresent(big, "tratte"))
        Dim tratte As DataTable = AccessManager.GetTable(big, "SELECT NBIG, Tratta, Cmp, Classe FROM Tratte ORDER BY NBIG, Tratta")
        ' Ticket 001 gives FCO - LHR (AZ, Y) and LHR - FCO (BA, Y), and its empty groups 3 to 16
        ' give no rows. Ticket 002 gives "MXP - " with an empty Cmp and Classe.
        Assert.Equal(New String() {"001|FCO - LHR|AZ|Y", "001|LHR - FCO|BA|Y", "002|MXP - ||"},
                     tratte.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
    End Sub

End Class
