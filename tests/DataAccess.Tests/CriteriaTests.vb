Imports System.IO
Imports System.Data.Odbc
Imports BraraNex.Obretor.DataAccess

' The CRITERIA lookups through the ODBC driver they name (its stand-in over SQLite, stubs/odbc):
' each table is one file at the dbq path, which for PercorsoDati "/x/" is the file "\01\table" in /x.
Public Class CriteriaTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder for each test instance; it ends in a slash, which the dbq path then follows
    ''' with a backslash and the company code.
    ''' </summary>
    Private ReadOnly radice As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"
    ''' <summary>
    ''' The company Tabella writes under; AnagraficheNomeEDescrizione switches it to 02 halfway
    ''' through to build the second company's table.
    ''' </summary>
    Private azienda As String = "01"

    Public Sub New()
        Directory.CreateDirectory(radice)
        ' PercorsoDati is shared static state of BaseDAO, so each instance points every DAO at its
        ' own folder before its test runs.
        BaseDAO.PercorsoDati = radice
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the connections the DAOs opened, before the next test points PercorsoDati at
        ' another folder.
        BaseDAO.CloseAllConnections()
    End Sub

    ''' <summary>
    ''' Creates table nome under the current company and inserts each riga, where colonne lists the
    ''' column names and each riga is a literal VALUES list.
    ''' </summary>
    Private Sub Tabella(ByVal nome As String, ByVal colonne As String, ByVal ParamArray righe() As String)
        Using conn As New OdbcConnection("Driver={Prologue CRITERIA driver 32bit};dbq=" & radice & "\" & azienda & "\" & nome)
            conn.Open()
            Call New OdbcCommand("CREATE TABLE " & nome & " (" & colonne & ")", conn).ExecuteNonQuery()
            For Each riga As String In righe
                Call New OdbcCommand("INSERT INTO " & nome & " VALUES (" & riga & ")", conn).ExecuteNonQuery()
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AnagraficheNomeEDescrizione()
        ' The key holds an apostrophe and the name two trailing blanks: the name comes back
        ' trimmed, the description joins name, city and province with " - ", and a missing key
        ' gives the empty string.
        Tabella("jcoiana", "anakey, ananom, anacit, anaprv", "'O''Brien', 'Viaggi Rossi  ', 'Roma', 'RM'")
        Assert.Equal("Viaggi Rossi", AnagraficheDAO.Anagrafica_GetName("01", "O'Brien"))
        Assert.Equal("Viaggi Rossi - Roma - RM", AnagraficheDAO.Anagrafica_GetDescription("01", "O'Brien"))
        Assert.Equal("", AnagraficheDAO.Anagrafica_GetName("01", "nessuno"))
        Assert.Equal("", AnagraficheDAO.Anagrafica_GetDescription("01", "nessuno"))
        ' each company reads its own table, also after the other company's was opened
        azienda = "02"
        Tabella("jcoiana", "anakey, ananom, anacit, anaprv", "'O''Brien', 'Viaggi Bianchi', 'Pisa', 'PI'")
        Assert.Equal("Viaggi Bianchi", AnagraficheDAO.Anagrafica_GetName("02", "O'Brien"))
        Assert.Equal("Viaggi Rossi", AnagraficheDAO.Anagrafica_GetName("01", "O'Brien"))
    End Sub

    <Fact>
    Public Sub DescrizioniDeiCodici()
        ' The two S1 rows differ in staktr; the answer is Sport, the row with '1', and an absent
        ' code gives the empty string.
        Tabella("javesta", "stakco, staktr, stades", "'S1', '1', 'Sport'", "'S1', '2', 'Altro'")
        Tabella("javecso", "csokey, csodes", "'C1', 'Categoria uno'")
        Assert.Equal("Sport", ServiziDAO.GetCodStatDescr("01", "S1"))
        Assert.Equal("", ServiziDAO.GetCodStatDescr("01", "S2"))
        Assert.Equal("Categoria uno", ServiziDAO.GetCategoriaDescr("01", "C1"))
        ' an empty key answers without opening a connection (there is no javecde table)
        Assert.Equal("", ServiziDAO.GetDestinazioneDescr("01", ""))
    End Sub

    <Fact>
    Public Sub ServizioSottoServiziEDisponibilita()
        Tabella("jtopset", "tosetkey, tosetdes", "'SRV', 'Tour'")
        Tabella("jtopser", "toserkco, toserktp, toserfti, toserdes", "'SRV', 'B', 'S', 'Hotel'", "'SRV', 'A', 'P', 'Volo'")
        ' Availability and price rows are keyed by service and sub-service together, so SRV plus A
        ' is SRVA; the todisset_n columns hold weekday numbers and the todisf columns one-letter
        ' flags.
        Tabella("jtopdis", "todiskco, todiskdt, todisset_1, todisset_2, todisset_3, todisset_4, todisset_5, todisset_6, todisfts, todisfdp, todisfdn",
                "'SRVA', '2026-02-01', 1, 3, 7, 0, 0, 0, 'F', 'X', 'N'", "'SRVA', '2026-01-01', 6, 0, 0, 0, 0, 0, 'X', 'P', 'X'")
        Assert.Equal("Tour", ServiziDAO.Servizio_Read("01", "SRV").Rows(0)("tosetdes"))
        Assert.Null(ServiziDAO.Servizio_Read("01", "NO"))
        Dim sotto As DataTable = ServiziDAO.Servizio_GetSottoServizi("01", "SRV")
        ' Sub-services come ordered by type, A before B even though B was inserted first; flag P
        ' reads Principale and S reads Sistemazione.
        Assert.Equal(New Object() {"A", "P", "Volo", "Principale"}, sotto.Rows(0).ItemArray)
        Assert.Equal("Sistemazione", sotto.Rows(1)("toserfti_descr"))
        Assert.Equal("Hotel", ServiziDAO.SottoServizio_Read("01", "SRV", "B").Rows(0)("toserdes"))
        Assert.Null(ServiziDAO.SottoServizio_Read("01", "SRV", "Z"))
        Dim disp As DataTable = ServiziDAO.Servizio_GetDisponibilità("01", "SRV", "A")
        ' Rows come in date order with progressivo counting from 1: the January row is first, its
        ' 6 sets cadenza_sab and its P reads Pax; the February row's 1, 3 and 7 set Monday,
        ' Wednesday and Sunday.
        Assert.Equal(1, disp.Rows(0)("progressivo"))
        Assert.Equal(True, disp.Rows(0)("cadenza_sab"))
        Assert.Equal("Pax", disp.Rows(0)("todisfdp_descr"))
        Assert.Equal(New Object() {2, True, True, True, "Free Sale", "Num"}, New Object() {disp.Rows(1)("progressivo"), disp.Rows(1)("cadenza_lun"), disp.Rows(1)("cadenza_mer"), disp.Rows(1)("cadenza_dom"), disp.Rows(1)("todisfts_descr"), disp.Rows(1)("todisfdn_descr")})
        Assert.Null(ServiziDAO.Servizio_GetDisponibilità("01", "NO", ""))
    End Sub

    <Fact>
    Public Sub ListiniPrezziConIlCliente()
        Tabella("jcoiana", "anakey, ananom, anacit, anaprv", "'C1', 'Viaggi Rossi', 'Roma', 'RM'")
        Tabella("jtoppat", "topvtkco, topvtkfl, topvtkcl, topvtdli, topvtcva, topvtfat", "'SRVA', 'C', 'C1', 'Listino cliente', 'EUR', 1", "'SRVA', 'G', '', 'Generico', 'EUR', 1")
        Dim testate As DataTable = ServiziDAO.Servizio_PrezziGetTestataListini("01", "SRV", "A")
        ' The header order is not asserted, so the type and client pairs are sorted first; flag C
        ' takes the client's description from jcoiana, while G leaves it empty.
        Dim descrizioni = testate.Rows.Cast(Of DataRow)().Select(Function(r) r("tipo_descr").ToString() & "|" & r("cliente_descr").ToString()).OrderBy(Function(d) d).ToArray()
        Assert.Equal(New String() {"Cliente|Viaggi Rossi - Roma - RM", "Generico|"}, descrizioni)
        Assert.Null(ServiziDAO.Servizio_PrezziGetTestataListini("01", "NO", ""))
    End Sub

    <Fact>
    Public Sub FlagConIloroRipieghi()
        ' Unknown codes fall back: ? gives BOOKING, an empty flag the full cumulation text and Z
        ' gives Ns. Agenzia, while a lower-case i still gives INT.
        Assert.Equal("WEB", ServiziDAO.GetFlagGestioneWeb("W"))
        Assert.Equal("BOOKING", ServiziDAO.GetFlagGestioneWeb("?"))
        Assert.Equal("3-(PF_LA+VL+PP+SP)", ServiziDAO.GetFlagCumulabilità(""))
        Assert.Equal("Ns. Agenzia", ServiziDAO.GetTipoPagamentoDescr("Z"))
        Assert.Equal("Acconto", ServiziDAO.GetTipoPagamentoDescr("P"))
        Assert.Equal("INT", ServiziDAO.GetFlagIODescr("i"))
        Assert.Equal("ORG", ServiziDAO.GetFlagIODescr("O"))
    End Sub

End Class
