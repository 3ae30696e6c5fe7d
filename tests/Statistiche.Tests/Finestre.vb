Imports System.IO
Imports Braranex.Obretor.Statistiche
Imports DevComponents.DotNetBar

''' <summary>Drives the windows as the user does: menu entries, filter selectors, report buttons.</summary>
Friend Module Finestre

    Friend ReadOnly Cartella As String = Path.GetDirectoryName(GetType(Finestre).Assembly.Location)

    ''' <summary>Registers the Jet OLE DB stand-in as the host does.</summary>
    Friend Sub RegistraOleDb()
        GetType(AccessManager).Assembly.GetType("System.Data.OleDb.OleDbFactory").GetMethod("Registra").Invoke(Nothing, Nothing)
    End Sub

    ''' <summary>Loads a data file with expoacc and places the archive beside the program; returns its path.</summary>
    Friend Function Archivio(ByVal tipo As String, ByVal ParamArray righe() As String) As String
        Dim dati As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(dati, righe)
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Cartella, "expoacc.exe") & """ " & tipo & " " & dati)
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            p.WaitForExit()
        End Using
        Dim destinazione As String = Path.Combine(Application.StartupPath, tipo & "1.mdb")
        File.Copy(Path.Combine(Cartella, tipo & "1.mdb"), destinazione, True)
        Return destinazione
    End Function

    Friend Function Trova(Of T As Control)(ByVal padre As Control, ByVal nome As String) As T
        Return DirectCast(padre.Controls.Find(nome, True)(0), T)
    End Function

    ''' <summary>Opens a report from the main window's menu of the archive and returns its window.</summary>
    Friend Function ApriReport(ByVal archivio As String, ByVal voce As String, Optional ByVal periodoPrecedente As Boolean = False) As frmReportBase
        Dim principale As New frmStatistiche("", "", False, "")
        principale.Show()
        Dim menu As MenuStrip = principale.MainMenuStrip
        DirectCast(menu.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Confronta con periodo precedente"), ToolStripMenuItem).Checked = periodoPrecedente
        For Each m As ToolStripDropDownItem In menu.Items
            If m.Text = archivio Then
                For Each e As ToolStripItem In m.DropDownItems
                    If e.Text = voce Then e.PerformClick()
                Next
            End If
        Next
        Dim finestra As frmReportBase = DirectCast(principale.OwnedForms(0), frmReportBase)
        Application.DoEvents()
        Return finestra
    End Function

    ''' <summary>Picks a filter in selector n (1 to 6) and types its two values.</summary>
    Friend Sub Filtra(ByVal finestra As Form, ByVal n As Integer, ByVal filtro As String, ByVal da As String, ByVal a As String)
        Dim selettore As DG_ControlloFiltro = Trova(Of DG_ControlloFiltro)(finestra, "DG_ControlloFiltro" & n)
        selettore.DG_Cmb_Filtro.SelectedItem = filtro
        Assert.Equal(filtro, selettore.DG_Cmb_Filtro.Text)
        selettore.DG_TextFiltro1.DG_Text.Text = da
        selettore.DG_TextFiltro2.DG_Text.Text = a
    End Sub

    ''' <summary>Picks a fixed-list filter in selector n and its value in the first list.</summary>
    Friend Sub FiltraLista(ByVal finestra As Form, ByVal n As Integer, ByVal filtro As String, ByVal valore As String)
        Dim selettore As DG_ControlloFiltro = Trova(Of DG_ControlloFiltro)(finestra, "DG_ControlloFiltro" & n)
        selettore.DG_Cmb_Filtro.SelectedItem = filtro
        Trova(Of ComboBox)(selettore.DG_TextFiltro1, "DG_Combo").SelectedItem = valore
    End Sub

    ''' <summary>Presses an entry of "Visualizza Report..." and returns what the viewer shows.</summary>
    Friend Function Visualizza(ByVal finestra As Form, ByVal bottone As String) As String
        Dim menu As ButtonX = Trova(Of ButtonX)(finestra, "buttonX5")
        Dim voce As BaseItem = menu.SubItems.Find(Function(i) i.Name = bottone)
        Assert.True(voce.Enabled, bottone & " non abilitato")
        voce.RaiseClick()
        Return Trova(Of Control)(finestra, "CrystalReportViewer1").Controls(0).Text
    End Function

End Module
