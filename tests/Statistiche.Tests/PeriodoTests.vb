Imports System.IO
Imports Braranex.Obretor.Statistiche

' The period of an archive, from the main window's "Periodo..." entry; the archive and
' statistiche.config lie in the program's folder (in-process, the runner's).
Public Class PeriodoTests
    Implements IDisposable

    Private ReadOnly archivio As String
    ''' <summary>
    ''' This settings file is deleted before and after each test, so every test starts with no saved
    ''' period.
    ''' </summary>
    Private ReadOnly config As String = Path.Combine(Application.StartupPath, "statistiche.config")

    Public Sub New()
        RegistraOleDb()
        File.Delete(config)
        ' The three records fall in January, February and April 2026.
        archivio = Finestre.Archivio("PRA", "A" & vbTab & "D", "Cliente" & vbTab & "Data", "Rossi" & vbTab & "15/01/2026", "Bianchi" & vbTab & "15/02/2026", "Verdi" & vbTab & "15/04/2026")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(archivio)
        File.Delete(config)
    End Sub

    ''' <summary>Fills the period inputs from the main window and confirms; risposta answers frmPeriodoPrecedente.</summary>
    Private Function Periodo(ByVal numero As Integer, ByVal risposta As String) As String
        Dim principale As New frmStatistiche("", "", False, "")
        principale.Show()
        Dim menu As ToolStripMenuItem = principale.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(m) m.Text = "Database Pratiche")
        menu.DropDownItems.Cast(Of ToolStripItem)().First(Function(v) v.Text = "Periodo...").PerformClick()
        Dim finestra As Form = principale.OwnedForms.Last()
        ' These inputs ask for periods of one month starting 1 January, numero of them.
        Trova(Of ComboBox)(finestra, "cmbElaboraSu").SelectedItem = Globals.PRENOTAZIONE_PRA
        Trova(Of ComboBox)(finestra, "cmbPeriodo").SelectedItem = "Mese"
        Trova(Of NumericUpDown)(finestra, "numPeriodi").Value = numero
        Trova(Of DateTimePicker)(finestra, "dtpDa").Value = New Date(2026, 1, 1)
        ' mostrato stays "" when frmPeriodoPrecedente never appears, as on the first call with no
        ' period yet.
        Dim mostrato As String = ""
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim domanda As frmPeriodoPrecedente = Application.OpenForms.OfType(Of frmPeriodoPrecedente)().FirstOrDefault()
                                   If domanda Is Nothing Then Return
                                   timer.Stop()
                                   ' This records the kind and count of the period already stored,
                                   ' then answers with the named button.
                                   mostrato = Trova(Of Label)(domanda, "lblPeriodo").Text & " " & Trova(Of Label)(domanda, "lblNumPeriodi").Text
                                   Trova(Of Button)(domanda, risposta).PerformClick()
                               End Sub
        timer.Start()
        Trova(Of Button)(finestra, "btnConferma").PerformClick()
        timer.Stop()
        principale.Close()
        Return mostrato
    End Function

    Private Function Righe() As String()
        Return AccessManager.GetTable(archivio, "SELECT ID, Periodo FROM Periodo ORDER BY ID, Periodo").Rows.Cast(Of DataRow)() _
            .Select(Function(r) r(0).ToString() & ":" & r(1).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub PeriodoCreatoMantenutoERicreato()
        ' Three months from 1 January cover January to March, so Rossi (ID 1) falls in period 1
        ' and Bianchi (ID 2) in period 2, while Verdi in April falls outside.
        Assert.Equal("", Periodo(3, "btnMantieni"))
        Assert.Equal(New String() {"1:1", "2:2"}, Righe())
        ' The question shows the stored "Mese 3". btnMantieni keeps the old Periodo rows, and
        ' btnCrea rebuilds them with four months, adding Verdi (ID 3) in period 4.
        Assert.Equal("Mese 3", Periodo(4, "btnMantieni"))
        Assert.Equal(New String() {"1:1", "2:2"}, Righe())
        Assert.Equal("Mese 3", Periodo(4, "btnCrea"))
        Assert.Equal(New String() {"1:1", "2:2", "3:4"}, Righe())
        ' Resetting the values in memory before LoadFromXML shows that the last confirmed settings
        ' come from statistiche.config.
        AppSettings.Values.PeriodoPra = New AppSettings.PeriodoStruct()
        AppSettings.LoadFromXML()
        Assert.Equal(4, AppSettings.Values.PeriodoPra.NumeroPeriodi)
        Assert.Equal(Globals.PRENOTAZIONE_PRA, AppSettings.Values.PeriodoPra.ElaboraSu)
    End Sub

End Class
