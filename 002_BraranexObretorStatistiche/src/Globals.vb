''' <summary>
''' Groups the shared constants used across the statistics code: labels for period types, ticket
''' field names, Access database file names, the settings file name that AppSettings combines with
''' the startup path, table and form titles, and filter captions. The enums give report, period and
''' graph types explicit numeric values that are not in declaration order, so reordering members
''' keeps their values but editing a number changes them. FILTRO_REFERENTE and FILTRO_NS_REFERENTE
''' differ only in letter case, which matters to case-sensitive comparisons. FlagPeriodo is the only
''' instance member, so each Globals object has its own copy.
''' </summary>
Public Class Globals
    Public Const PRENOTAZIONE_ESP As String = "Prenotazione (Esp)"
    Public Const INIZIO_FINE_ESP As String = "Inizio/Fine (Esp)"
    Public Const INIZIO_ESP As String = "Inizio (Esp)"

    Public Const PRENOTAZIONE_PRA As String = "Prenotazione (Pra)"
    Public Const INIZIO_FINE_PRA As String = "Inizio/Fine (Pra)"
    Public Const INIZIO_PRA As String = "Inizio (Pra)"

    ''' <remarks>campo biglietti</remarks>
    Public Const EMISSIONE As String = "Emissione"
    ''' <remarks>campo biglietti</remarks>
    Public Const INIZIO As String = "Inizio"

    Public Const DB_BIG_NAME As String = "BIG1.mdb"
    Public Const DB_PRA_NAME As String = "PRA1.mdb"
    Public Const DB_ESP_NAME As String = "ESP1.mdb"
    Public Const DB_TOP_NAME As String = "TOP1.mdb"

    Public Const SETTINGS_FILE_NAME As String = "statistiche.config"

    Public Const TBL_FORM_NAME_DATABASE_PRATICHE As String = "Database Pratiche"
    Public Const TBL_FORM_NAME_DATABASE_ESPLETAMENTI As String = "Database Espletamenti"
    Public Const TBL_FORM_NAME_DATABASE_BIGLIETTI As String = "Database Biglietti"
    Public Const TBL_FORM_NAME_DATABASE_VOLI As String = "Database Voli"

    Public Const TBL_PERIODO As String = "Periodo"

    'filtri
    Public Const FILTRO_VALUE_EMPTY As String = "Valori vuoti"

    Public Const FILTRO_DATA_PRATICA As String = "Data pratica"
    Public Const FILTRO_INIZIO_PRATICA As String = "Inizio pratica"
    Public Const FILTRO_FINE_PRATICA As String = "Fine pratica"
    Public Const FILTRO_AGENZIA As String = "Agenzia"
    Public Const FILTRO_PROMOTORE As String = "Promotore"
    Public Const FILTRO_PROMOTORE_PRATICA As String = "Promotore Pratica"

    Public Const FILTRO_GRUPPO As String = "Gruppo/Network"
    Public Const FILTRO_GRUPPI As String = "Gruppo"

    Public Const FILTRO_CLIENTE As String = "Cliente"

    Public Const FILTRO_CATEGORIA As String = "Categoria"
    Public Const FILTRO_CATEGORIA_CLIENTE As String = "Categoria cliente"
    Public Const FILTRO_CATEGORIA_OPERATORE As String = "Categoria operatore"
    Public Const FILTRO_CATEGORIA_VOUCHER As String = "Categoria voucher"

    Public Const FILTRO_ZONA As String = "Zona"
    Public Const FILTRO_ZONA_CLIENTE As String = "Zona cliente"
    Public Const FILTRO_ZONA_OPERATORE As String = "Zona operatore"
    Public Const FILTRO_ZONA_VOUCHER As String = "Zona voucher"

    Public Const FILTRO_ATTIVITA As String = "Attività"
    Public Const FILTRO_ATTIVITA_CLIENTE As String = "Attività cliente"
    Public Const FILTRO_ATTIVITA_OPERATORE As String = "Attività operatore"
    Public Const FILTRO_ATTIVITA_VOUCHER As String = "Attività voucher"

    Public Const FILTRO_COD_STAT1 As String = "Cod.Statistico 1"
    Public Const FILTRO_COD_STAT1_RAG1 As String = "Cod.Stat. 1 - Rag.1"
    Public Const FILTRO_COD_STAT1_RAG2 As String = "Cod.Stat. 1 - Rag.2"
    Public Const FILTRO_COD_STAT1_RAG3 As String = "Cod.Stat. 1 - Rag.3"
    Public Const FILTRO_COD_STAT1_RAG4 As String = "Cod.Stat. 1 - Rag.4"

    Public Const FILTRO_COD_STAT2 As String = "Cod.Statistico 2"

    Public Const FILTRO_FILIALE As String = "Filiale"
    Public Const FILTRO_SETTORE As String = "Settore"
    Public Const FILTRO_UTENTE As String = "Utente"

    Public Const FILTRO_DESTINAZIONE As String = "Destinazione"
    Public Const FILTRO_PROGRAMMA As String = "Programma"
    Public Const FILTRO_PRIMO_BENEFICIARIO As String = "1° Beneficiario"

    Public Const FILTRO_DATA_EMISSIONE As String = "Data Emissione"
    Public Const FILTRO_DATA_PARTENZA As String = "Data Partenza"

    Public Const FILTRO_NOMINATIVO As String = "Nominativo"
    Public Const FILTRO_COMPAGNIA As String = "Compagnia"
    Public Const FILTRO_AREA_DEST As String = "Area Destinazione"
    Public Const FILTRO_TIPO_BIGLIETTO As String = "Tipo Biglietto"
    Public Const FILTRO_TIPO_BIGLIETTERIA As String = "Tipo Biglietteria"
    Public Const FILTRO_NS_REFERENTE As String = "Ns referente"
    Public Const FILTRO_COD_SERVIZIO As String = "Codice Servizio"
    Public Const FILTRO_OPERATORE As String = "Operatore"

    Public Const FILTRO_PARTENZA As String = "Partenza"
    Public Const FILTRO_ARRIVO As String = "Arrivo"
    Public Const FILTRO_TRATTE As String = "Tratte"
    Public Const FILTRO_VUOTO_PIENO As String = "Vuoto per pieno"

    Public Const FILTRO_INIZIO_ESPLETAMENTO As String = "Inizio espletamento"
    Public Const FILTRO_FINE_ESPLETAMENTO As String = "Fine espletamento"
    Public Const FILTRO_COD_STAT_ESP As String = "Cod.Statistico espletamento"

    Public Const FILTRO_COD_STAT1_PRA As String = "Cod.Statistico 1 pratica"
    Public Const FILTRO_COD_STAT2_PRA As String = "Cod.Statistico 2 pratica"

    Public Const FILTRO_COD_DESC2_ESP As String = "Cod.Descrittivo 2 espletamento"

    Public Const FILTRO_REFERENTE As String = "Ns Referente"
    Public Const FILTRO_VOUCHER As String = "Voucher"
    Public Const FILTRO_TIPO_SERVIZIO As String = "Tipo servizio"
    Public Const FILTRO_CITTA As String = "Citta'"
    Public Const FILTRO_PROV As String = "Provincia"

    Public Enum EnumTipoPeriodo
        etpTuttiESP = 1
        etpTuttiPRA = 2
        etpEspletamenti = 3
        etpPratiche = 4
        etpInizio = 5
        etpTuttiBiglietti = 6
    End Enum

    Public Enum EnumReportPratiche
        erpElencoPratiche = 107
        erpElencoPraticheTipologiaCliente = 108
        erpElencoPraticheDestinazione = 109
        erpGraficoCliente = 106
        erpGraficoDestinazioni = 103
        erpGraficoCodStatistici = 104
        erpZonaProvCliente = 100
        erpZonaProvClientePromotori = 101
        erpPeriodoNonProvv = 154
        erpPeriodo = 150
        erpPeriodoPromotori = 155
        erpProgrammaZonaProvCliente = 105
        erpGestPraticheUtenti = 152
        erpGestPraticheFiliali = 153
        erpProfitLoss = 156
        erpPraStatServizio = 157
        erpPraStatCliente = 158
        erpPraStatOperatore = 159
        erpElencoPraDestProcap = 160
        erpGraficoCodStatistici2 = 161
        erpZonaProvClienteExt = 162
    End Enum

    Public Enum EnumReportBiglietti
        erbPeriodoVendutoMese = 1001
        erbPeriodoVendutoCompagnia = 1003
        erbPeriodoVendutoClasse = 1002
        erbPeriodoVendutoCliente = 1005
        erbPeriodoVendutoCittà = 1004
        erbVendutoArea = 9
        erbVendutoCliente = 4
        erbVendutoClienteCmpCS = 11
        erbVendutoClienteCentroCosto = 10
        erbVendutoClienteCmpAreaClasse = 2
        erbVendutoClienteAreaCmpClasse = 5
        erbVendutoClienteNominativo = 3
        erbVendutoDestinazioneCmp = 6
        erbTrattaCmpClasse = 101
        erbCompagniaTratta = 102
        erbFullFare = 103
        erbCommesse = 104
        erbMotivazioni = 12
    End Enum

    Public Enum EnumReportEspletamenti
        ereCategoriaOperatore = 4
        ereAgenziaCatOperatore = 13
        ereCatOperatoreAgenzia = 15
        ereCentroCosto = 0
        ereCommessa = 3
        erePeriodo = 1
        erePeriodoDestClienti = 11
        erePeriodoOperatore = 14
        erePeriodoCodStatistico = 8
        erePeriodoOpNetwork = 20
        ereZonaProvCliVoucher = 10
        ereZonaProvVoucher = 2
        ereZonaProvVoucherCli = 5
        ereZonaProvCli = 12
        ereProgrammaOperatore = 6
        ereGraficoFiliali = 7
        ereVendutoDest2 = 16
        ereVendutoStat1 = 17
        ereVendutoStat2 = 18
        ereVendutoSta1Stat2 = 19
        erePresenzeMese = 21
        ereTipoBt = 22
    End Enum

    Public Enum EnumReportTop
        ertOrdinamentoData = 3000
        ertOrdinamentoOperatoreServizio = 3001
    End Enum

    Public Enum EnumGraphType
        etyPratiche = 1
        etyBiglietti = 2
        etyEspletamenti = 3
        etyTop = 4
    End Enum

    Public FlagPeriodo As Boolean = False

End Class
