Imports System.IO
Imports BraraNex.Obretor.Common
Imports Xunit

Public Class ObretorIniFileTests

    ''' <summary>
    ''' Each call gives a new name in the temp folder, built from a fresh GUID, so no test reads
    ''' another's keys.
    ''' </summary>
    Private Function NuovoFile() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
    End Function

    <Fact>
    Public Sub ScriviPoiLeggiRestituisceIlValore()
        Dim percorso As String = NuovoFile()
        ObretorIniFile.Scrivi("Filtri", "tasse", "si", percorso)
        Assert.Equal("si", ObretorIniFile.Leggi("Filtri", "tasse", percorso))
        Assert.Equal("", ObretorIniFile.Leggi("Filtri", "assente", percorso))
        ' A file never written answers the empty string, just as a missing key in a present
        ' section does.
        Assert.Equal("", ObretorIniFile.Leggi("Filtri", "tasse", NuovoFile()))
    End Sub

    <Fact>
    Public Sub ScriviSostituisceSoloLaChiaveDellaSezione()
        Dim percorso As String = NuovoFile()
        ' Sections and keys match without regard to case: writing b/k replaces only K=due in [B],
        ' the spaces around = in k = uno are dropped on reading, and a new key joins [A].
        IO.File.WriteAllText(percorso, "[A]" & vbLf & "k = uno" & vbLf & "[B]" & vbLf & "K=due" & vbLf)
        ObretorIniFile.Scrivi("b", "k", "tre", percorso)
        ObretorIniFile.Scrivi("A", "nuova", "quattro", percorso)
        Assert.Equal("uno", ObretorIniFile.Leggi("A", "K", percorso))
        Assert.Equal("tre", ObretorIniFile.Leggi("B", "k", percorso))
        Assert.Equal("quattro", ObretorIniFile.Leggi("a", "nuova", percorso))
        Assert.Equal("", ObretorIniFile.Leggi("A", "tre", percorso))
    End Sub

    <Fact>
    Public Sub LeggiTroncaAlBufferDi255Caratteri()
        Dim percorso As String = NuovoFile()
        ObretorIniFile.Scrivi("S", "lungo", New String("x"c, 300), percorso)
        ' Of 300 characters written, 254 come back, one fewer than the 255-character buffer.
        Assert.Equal(New String("x"c, 254), ObretorIniFile.Leggi("S", "lungo", percorso))
    End Sub

    <Fact>
    Public Sub DG_EscapeRendeLetteraliIJolly()
        ' Each of % _ * ? # [ is wrapped in brackets, while a closing bracket and an apostrophe
        ' stay as they are.
        Assert.Equal("a[%]b[_]c[*]d[?]e[#]f[[]g]", DG_FunzioniComuni.DG_Escape("a%b_c*d?e#f[g]"))
        Assert.Equal("O'Brien", DG_FunzioniComuni.DG_Escape("O'Brien"))
    End Sub

End Class
