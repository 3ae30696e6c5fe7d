''' <summary>
''' Reads service records and their sub-services, availability periods, cost price lists and sale
''' price lists from company-specific tables, and turns one-letter flag codes into display text.
''' Each database method gets a connection from GetConnection for the table and company, opens it,
''' and builds a SQL string whose quoted values pass through SqlEscape. It then fills a DataTable or
''' a single value, and a non-positive result turns into Nothing or an empty string. Row-returning
''' methods then append computed columns: a 1-based progressivo, seven Boolean weekday columns set
''' by setDisponibilitàCadSettimanale, and description columns filled from fixed text or from the
''' shared two-column code tables read by searchMultiArray. Availability and list keys are formed by
''' appending the sub-service code to the service code.
''' </summary>
Public Class ServiziDAO
	Inherits BaseDAO

#Region " Metodi statici pubblici "

	''' <summary>
	''' A blank or whitespace key is trimmed to "" by searchMultiArray, which matches the empty-code
	''' row of _flagCalcoloImporto, so a blank flag yields "Forfait Iniziale" and not an empty
	''' string; " g " yields "Giorni".
	''' </summary>
	Public Shared Function GetFlagCalcoloImporto(ByVal key As String) As String
		Return searchMultiArray(_flagCalcoloImporto, 0, key, 1)
	End Function

	''' <summary>
	''' The lookup ignores case and trims the key; an unknown code returns "", as do the plain
	''' lookups below.
	''' </summary>
	Public Shared Function GetFlagDipRiferiti(ByVal key As String) As String
		Return searchMultiArray(_flagDipRiferiti, 0, key, 1)
	End Function

	Public Shared Function GetFlagDisponibilità(ByVal key As String) As String
		Return searchMultiArray(_flagDisponibilità, 0, key, 1)
	End Function

	''' <summary>
	''' An unknown or blank code falls back to the "N" row, so "z" returns "BOOKING" and "w" returns
	''' "WEB"; the result is empty only if _flagGestioneWeb loses its "N" row.
	''' </summary>
	Public Shared Function GetFlagGestioneWeb(ByVal key As String) As String
		Dim result As String

		result = searchMultiArray(_flagGestioneWeb, 0, key, 1)
		If Not (result = "") Then
			Return result
		Else
			Return searchMultiArray(_flagGestioneWeb, 0, "N", 1)
		End If
	End Function

	''' <summary>
	''' Unknown or blank codes fall back to the row keyed "3", so "9" returns "3-(PF_LA+VL+PP+SP)".
	''' </summary>
	Public Shared Function GetFlagCumulabilità(ByVal key As String) As String
		Dim result As String

		result = searchMultiArray(_flagCumulabilità, 0, key, 1)
		If Not (result = "") Then
			Return result
		Else
			Return searchMultiArray(_flagCumulabilità, 0, "3", 1)
		End If

	End Function

	Public Shared Function GetGiornoPreferenziale(ByVal key As String) As String
		Return searchMultiArray(_flagGiornoPref, 0, key, 1)
	End Function

	Public Shared Function GetFlagInizio(ByVal key As String) As String
		Return searchMultiArray(_flagInizio, 0, key, 1)
	End Function

	Public Shared Function GetFlagStatPaxDescr(ByVal key As String) As String
		Return searchMultiArray(_flagStatPax, 0, key, 1)
	End Function

	''' <summary>
	''' Servizio_GetSottoServizi uses this to fill toserfti_descr for each sub-service row; codes
	''' absent from _tipologie give "".
	''' </summary>
	Public Shared Function GetTipologiaDescr(ByVal key As String) As String
		Return searchMultiArray(_tipologie, 0, key, 1)
	End Function

	Public Shared Function GetFlagPrezzoDescr(ByVal key As String) As String
		Return searchMultiArray(_flagPrezzo, 0, key, 1)
	End Function

	''' <summary>
	''' This one is not table-driven: only "I" or "i" gives "INT", and every other value, blank
	''' included, gives "ORG". A Nothing key raises NullReferenceException at ToUpper.
	''' </summary>
	Public Shared Function GetFlagIODescr(ByVal key As String) As String
		key = key.ToUpper
		If (key = "I") Then
			Return "INT"
		Else
			Return "ORG"
		End If
	End Function

	Public Shared Function GetFlagStampaDescr(ByVal key As String) As String
		Return searchMultiArray(_flagStampaConferma, 0, key, 1)
	End Function

	''' <summary>
	''' Unknown or blank codes return the fixed text "Ns. Agenzia" in place of "", so only "O" and
	''' "P", in any case, get descriptions from _flagTipoPagamento.
	''' </summary>
	Public Shared Function GetTipoPagamentoDescr(ByVal key As String) As String
		Dim result As String

		result = searchMultiArray(_flagTipoPagamento, 0, key, 1)
		If Not (result = "") Then
			Return result
		Else
			Return "Ns. Agenzia"
		End If
	End Function

	''' <summary>
	''' Reads stades for the code from javesta, restricted to staktr='1'. An empty key returns ""
	''' before any connection is made, and so does a Nothing key, since VB string comparison treats
	''' Nothing as equal to "".
	''' </summary>
	Public Shared Function GetCodStatDescr(ByVal azienda As String, ByVal key As String) As String
		Dim dbP As DatabaseManager
		Dim queryString As String
		Dim intValue As Integer
		Dim result As Object = Nothing

		If key = "" Then
			Return ""
		End If

		dbP = GetConnection(Costanti.TABLE_JAVESTA, azienda)
		dbP.Open()
		queryString = "SELECT stades FROM javesta WHERE stakco ='" & SqlEscape(key) & "' AND staktr='1'"
		' The integer returned by ExecQueryValue decides the outcome: zero or below means not
		' found and gives "", and only a positive value lets result be cast to String.
		intValue = dbP.ExecQueryValue(queryString, result)
		If (intValue <= 0) Then
			Return ""
		Else
			Return CType(result, String)
		End If
	End Function

	''' <summary>
	''' Same pattern as GetCodStatDescr against javerdv, with siskcl fixed to '01' and the tipo
	''' argument narrowing sisktr; key and tipo are both escaped.
	''' </summary>
	Public Shared Function GetVoucherDescr(ByVal azienda As String, ByVal tipo As String, ByVal key As String) As String
		Dim dbP As DatabaseManager
		Dim queryString As String
		Dim intValue As Integer
		Dim result As Object = Nothing

		If key = "" Then
			Return ""
		End If

		dbP = GetConnection(Costanti.TABLE_JAVERDV, azienda)
		dbP.Open()
		queryString = "SELECT sisdes FROM javerdv WHERE siskco ='" & SqlEscape(key) & "' AND siskcl='01' AND sisktr='" & SqlEscape(tipo) & "'"
		intValue = dbP.ExecQueryValue(queryString, result)
		If (intValue <= 0) Then
			Return ""
		Else
			Return CType(result, String)
		End If
	End Function

	''' <summary>
	''' Looks up csodes by exact csokey, with no further filter; an empty key short-circuits to "".
	''' </summary>
	Public Shared Function GetCategoriaDescr(ByVal azienda As String, ByVal key As String) As String
		Dim dbP As DatabaseManager
		Dim queryString As String
		Dim intValue As Integer
		Dim result As Object = Nothing

		If key = "" Then
			Return ""
		End If

		dbP = GetConnection(Costanti.TABLE_JAVECSO, azienda)
		dbP.Open()
		queryString = "SELECT csodes FROM javecso WHERE csokey ='" & SqlEscape(key) & "'"
		intValue = dbP.ExecQueryValue(queryString, result)
		If (intValue <= 0) Then
			Return ""
		Else
			Return CType(result, String)
		End If
	End Function

	''' <summary>
	''' Same single-value pattern on javecde, returning cdedes for the matching cdekey.
	''' </summary>
	Public Shared Function GetDestinazioneDescr(ByVal azienda As String, ByVal key As String) As String
		Dim dbP As DatabaseManager
		Dim queryString As String
		Dim intValue As Integer
		Dim result As Object = Nothing

		If key = "" Then
			Return ""
		End If

		dbP = GetConnection(Costanti.TABLE_JAVECDE, azienda)
		dbP.Open()
		queryString = "SELECT cdedes FROM javecde WHERE cdekey ='" & SqlEscape(key) & "'"
		intValue = dbP.ExecQueryValue(queryString, result)
		If (intValue <= 0) Then
			Return ""
		Else
			Return CType(result, String)
		End If
	End Function

	''' <summary>
	''' Reads topetdes from jtoppet with topetkli fixed to '01', so descriptions for other values of
	''' that column are never returned here.
	''' </summary>
	Public Shared Function GetPercorsoDescr(ByVal azienda As String, ByVal key As String) As String
		Dim dbP As DatabaseManager
		Dim queryString As String
		Dim intValue As Integer
		Dim result As Object = Nothing

		If key = "" Then
			Return ""
		End If

		dbP = GetConnection(Costanti.TABLE_JTOPPET, azienda)
		dbP.Open()
		queryString = "SELECT topetdes FROM jtoppet WHERE topetkco ='" & SqlEscape(key) & "' AND topetkli ='01'"
		intValue = dbP.ExecQueryValue(queryString, result)
		If (intValue <= 0) Then
			Return ""
		Else
			Return CType(result, String)
		End If
	End Function

	''' <summary>
	''' Returns every column of jtopset for the service key. A non-positive query result gives
	''' Nothing and not an empty table, so callers must test for Nothing.
	''' </summary>
	Public Shared Function Servizio_Read(ByVal azienda As String, ByVal key As String) As DataTable
		Dim dbp As DatabaseManager
		Dim resultTable As DataTable = Nothing
		Dim intValue As Int32

		dbp = GetConnection(Costanti.TABLE_JTOPSET, azienda)
		dbp.Open()
		intValue = dbp.ExecQueryTable("SELECT * FROM jtopset WHERE tosetkey ='" & SqlEscape(key) & "'", resultTable)

		If intValue <= 0 Then resultTable = Nothing

		Return resultTable
	End Function

	Public Shared Function Servizio_GetSottoServizi(ByVal azienda As String, ByVal key As String) As DataTable
		Dim dbp As DatabaseManager
		Dim queryString As String
		Dim intValue As Int32
		Dim resultTable As DataTable = Nothing
		Dim currentRow As DataRow

		dbp = GetConnection(Costanti.TABLE_JTOPSER, azienda)
		dbp.Open()
		' Rows are sorted by toserktp, so sub-services come back in code order; only the type,
		' tipology flag and description columns are read.
		queryString = "SELECT toserktp, toserfti, toserdes FROM jtopser WHERE toserkco ='" & SqlEscape(key) & "' ORDER BY toserktp"
		intValue = dbp.ExecQueryTable(queryString, resultTable)

		If intValue <= 0 Then resultTable = Nothing

		If Not resultTable Is Nothing Then
			' The extra column starts as DBNull and is then set on every row, so after the loop
			' each row holds the _tipologie text or "".
			resultTable.Columns.Add(New DataColumn("toserfti_descr", GetType(String)))
			For Each currentRow In resultTable.Rows
				currentRow("toserfti_descr") = GetTipologiaDescr(currentRow("toserfti").ToString)
			Next
		End If

		Return resultTable
	End Function

	''' <summary>
	''' Both codes are used as given, without trimming, so any padding in the arguments must match
	''' the stored values; the result is every jtopser column or Nothing.
	''' </summary>
	Public Shared Function SottoServizio_Read(ByVal azienda As String, ByVal keyServizio As String, ByVal keySottoServizio As String) As DataTable
		Dim dbp As DatabaseManager
		Dim queryString As String
		Dim intValue As Int32
		Dim resultTable As DataTable = Nothing

		dbp = GetConnection(Costanti.TABLE_JTOPSER, azienda)
		dbp.Open()
		queryString = "SELECT * FROM jtopser WHERE toserkco ='" & SqlEscape(keyServizio) & "' AND toserktp ='" & SqlEscape(keySottoServizio) & "' "
		intValue = dbp.ExecQueryTable(queryString, resultTable)

		If intValue <= 0 Then resultTable = Nothing

		Return resultTable
	End Function

#Region " Disponibilità "

	Public Shared Function Servizio_GetDisponibilità(ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String) As DataTable
		Dim dbp As DatabaseManager
		Dim numRec As Integer = 1
		Dim nomeDisponibilità As String
		Dim queryString As String
		Dim intValue As Int32
		Dim resultTable As DataTable = Nothing
		Dim currentRow As DataRow

		dbp = GetConnection(Costanti.TABLE_JTOPDIS, azienda)
		dbp.Open()
		' The availability key is the service code with the sub-service code appended with no
		' separator: "ABC" and "01" give "ABC01", while a blank or whitespace-only sub-service
		' leaves "ABC". A Nothing nomeSottoServizio raises NullReferenceException at Trim.
		nomeDisponibilità = nomeServizio
		If Not nomeSottoServizio.Trim = "" Then
			nomeDisponibilità &= nomeSottoServizio
		End If
		queryString = "SELECT * FROM jtopdis WHERE todiskco ='" & SqlEscape(nomeDisponibilità) & "' ORDER BY todiskdt"
		intValue = dbp.ExecQueryTable(queryString, resultTable)

		If intValue <= 0 Then resultTable = Nothing

		If Not resultTable Is Nothing Then
			' Added columns start as DBNull on every row. Only the weekday columns named by
			' todisset_1 to todisset_6 and the descr columns whose flag matches get values, so the
			' others stay DBNull and not False or "".
			resultTable.Columns.Add(New DataColumn("progressivo", GetType(Int32)))
			resultTable.Columns.Add(New DataColumn("cadenza_lun", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_mar", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_mer", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_gio", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_ven", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_sab", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_dom", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("todisfts_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("todisfdp_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("todisfdn_descr", GetType(String)))
			For Each currentRow In resultTable.Rows
				' progressivo numbers rows from 1 in the todiskdt order of the query; the string
				' is converted to the Int32 column type on assignment.
				currentRow("progressivo") = numRec.ToString
				' Six day fields are read per row, each converted to Integer and mapped to one
				' weekday column. A row holding 1, 3, 5, 0, 0, 0 ends with Monday, Wednesday and
				' Friday True and the other four days DBNull.
				Call setDisponibilitàCadSettimanale(CType(currentRow("todisset_1"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("todisset_2"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("todisset_3"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("todisset_4"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("todisset_5"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("todisset_6"), Integer), currentRow)
				' Each flag gets text only for its one recognised letter, and the comparison is
				' exact, so a lowercase "f" leaves todisfts_descr unset.
				If (currentRow("todisfts") = "F") Then currentRow("todisfts_descr") = "Free Sale"
				If (currentRow("todisfdp") = "P") Then currentRow("todisfdp_descr") = "Pax"
				If (currentRow("todisfdn") = "N") Then currentRow("todisfdn_descr") = "Num"
				numRec = numRec + 1
			Next
		End If

		Return resultTable
	End Function

	''' <summary>
	''' Maps a day number to its cadenza column: 1 to 7 set Monday to Sunday. Any other value,
	''' 0 included, leaves the row unchanged. The method only ever sets True, so calling it for
	''' each day field collects several days on one row.
	''' </summary>
	Private Shared Sub setDisponibilitàCadSettimanale(ByVal value As Integer, ByVal currentRow As DataRow)
		Select Case value
			Case 1
				currentRow("cadenza_lun") = True
			Case 2
				currentRow("cadenza_mar") = True
			Case 3
				currentRow("cadenza_mer") = True
			Case 4
				currentRow("cadenza_gio") = True
			Case 5
				currentRow("cadenza_ven") = True
			Case 6
				currentRow("cadenza_sab") = True
			Case 7
				currentRow("cadenza_dom") = True
		End Select
	End Sub


#End Region 'Disponibilità

#Region " Listino "

	Public Shared Function Servizio_CostiGetTestataListini(ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String) As DataTable
		Dim dbp As DatabaseManager
		Dim numRec As Integer = 1
		Dim nomeListino As String
		Dim queryString As String
		Dim intValue As Int32
		Dim resultTable As DataTable = Nothing
		Dim currentRow As DataRow
		Dim tipoListino As String

		dbp = GetConnection(Costanti.TABLE_JTOPCAT, azienda)
		dbp.Open()
		nomeListino = nomeServizio
		If Not nomeSottoServizio.Trim = "" Then
			nomeListino &= nomeSottoServizio
		End If
		' Reads only the header columns of the cost lists whose tocotkco equals the composed
		' service plus sub-service key, built the same way as in Servizio_GetDisponibilità.
		queryString = "SELECT tocotkco, tocotkfl, tocotkcl, tocotdli, tocotcva, tocotfat FROM jtopcat WHERE tocotkco ='" & SqlEscape(nomeListino) & "' ORDER BY tocotkco"
		intValue = dbp.ExecQueryTable(queryString, resultTable)

		If intValue <= 0 Then resultTable = Nothing

		If Not resultTable Is Nothing Then
			resultTable.Columns.Add(New DataColumn("tipo_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("cliente_descr", GetType(String)))
			For Each currentRow In resultTable.Rows
				' The list type is upper-cased before comparison, so "g" and "G" both give
				' "Generico". Only "C" with a non-blank tocotkcl looks up the customer description
				' through AnagraficheDAO. Any other letter leaves both descr columns DBNull.
				tipoListino = currentRow("tocotkfl").ToString.ToUpper
				If (tipoListino = "G") Then
					currentRow("tipo_descr") = "Generico"
					currentRow("cliente_descr") = ""
				ElseIf (tipoListino = "C") Then
					currentRow("tipo_descr") = "Cliente"
					If currentRow("tocotkcl").trim <> "" Then
						currentRow("cliente_descr") = AnagraficheDAO.Anagrafica_GetDescription(azienda, currentRow("tocotkcl"))
					End If
				ElseIf (tipoListino = "S") Then
					currentRow("tipo_descr") = "Specifico"
					currentRow("cliente_descr") = ""
				End If
				numRec = numRec + 1
			Next
		End If

		Return resultTable
	End Function

	Public Shared Function Servizio_CostiGetRigheListino(ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String, ByVal tipo As String, ByVal codiceListino As String) As DataTable
		Dim dbp As DatabaseManager
		Dim numRec As Integer = 1
		Dim nomeListino As String
		Dim queryString As String
		Dim intValue As Int32
		Dim resultTable As DataTable = Nothing
		Dim currentRow As DataRow

		dbp = GetConnection(Costanti.TABLE_JTOPCAR, azienda)
		dbp.Open()
		nomeListino = nomeServizio
		If Not nomeSottoServizio.Trim = "" Then
			nomeListino &= nomeSottoServizio
		End If
		' Only codiceListino is trimmed before escaping; tipo and the composed key are used as
		' given. Rows come back ordered by tocorkdt.
		queryString = "SELECT * FROM jtopcar WHERE tocorkco ='" & SqlEscape(nomeListino) & "' AND tocorkfl ='" & SqlEscape(tipo) & "' AND tocorkcl ='" & SqlEscape(codiceListino.Trim) & "' ORDER BY tocorkdt"
		intValue = dbp.ExecQueryTable(queryString, resultTable)

		If intValue <= 0 Then resultTable = Nothing

		If Not resultTable Is Nothing Then
			' Same enrichment as the availability rows, over the tocorset_1 to tocorset_6 day
			' fields, plus three flag descriptions.
			resultTable.Columns.Add(New DataColumn("progressivo", GetType(Int32)))
			resultTable.Columns.Add(New DataColumn("cadenza_lun", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_mar", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_mer", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_gio", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_ven", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_sab", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_dom", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("tocorfcp_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("tocorfcn_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("tocorfcg_descr", GetType(String)))
			For Each currentRow In resultTable.Rows
				currentRow("progressivo") = numRec.ToString
				Call setDisponibilitàCadSettimanale(CType(currentRow("tocorset_1"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("tocorset_2"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("tocorset_3"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("tocorset_4"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("tocorset_5"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("tocorset_6"), Integer), currentRow)
				' fcp and fcn get text only for their exact letter. fcg always goes through
				' GetFlagCalcoloImporto, so a blank tocorfcg becomes "Forfait Iniziale" and an
				' unknown letter becomes "".
				If (currentRow("tocorfcp") = "P") Then currentRow("tocorfcp_descr") = "Pax"
				If (currentRow("tocorfcn") = "N") Then currentRow("tocorfcn_descr") = "Num"
				currentRow("tocorfcg_descr") = GetFlagCalcoloImporto(currentRow("tocorfcg"))
				numRec = numRec + 1
			Next
		End If

		Return resultTable
	End Function


#End Region 'Listino

#Region " Prezzi "

	Public Shared Function Servizio_PrezziGetTestataListini(ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String) As DataTable
		Dim dbp As DatabaseManager
		Dim nomeTable As String
		Dim numRec As Integer = 1
		Dim nomeListino As String
		Dim queryString As String
		Dim intValue As Int32
		Dim resultTable As DataTable = Nothing
		Dim currentRow As DataRow
		Dim tipoListino As String

		' The table name is kept in nomeTable and used both for GetConnection and in the FROM
		' clause, so connection and query target the same table; it comes from Costanti and is not
		' escaped.
		nomeTable = Costanti.TABLE_JTOPPAT
		dbp = GetConnection(nomeTable, azienda)
		dbp.Open()
		nomeListino = nomeServizio
		If Not nomeSottoServizio.Trim = "" Then
			nomeListino &= nomeSottoServizio
		End If
		' Mirrors Servizio_CostiGetTestataListini on the sale-price header table, with topvt
		' columns in place of tocot ones and the same G/C/S handling.
		queryString = "SELECT topvtkco, topvtkfl, topvtkcl, topvtdli, topvtcva, topvtfat FROM " & _
									nomeTable & " WHERE topvtkco ='" & SqlEscape(nomeListino) & "' ORDER BY topvtkco"
		intValue = dbp.ExecQueryTable(queryString, resultTable)

		If intValue <= 0 Then resultTable = Nothing

		If Not resultTable Is Nothing Then
			resultTable.Columns.Add(New DataColumn("tipo_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("cliente_descr", GetType(String)))
			For Each currentRow In resultTable.Rows
				tipoListino = currentRow("topvtkfl").ToString.ToUpper
				If (tipoListino = "G") Then
					currentRow("tipo_descr") = "Generico"
					currentRow("cliente_descr") = ""
				ElseIf (tipoListino = "C") Then
					currentRow("tipo_descr") = "Cliente"
					If currentRow("topvtkcl").trim <> "" Then
						currentRow("cliente_descr") = AnagraficheDAO.Anagrafica_GetDescription(azienda, currentRow("topvtkcl"))
					End If
				ElseIf (tipoListino = "S") Then
					currentRow("tipo_descr") = "Specifico"
					currentRow("cliente_descr") = ""
				End If
				numRec = numRec + 1
			Next
		End If

		Return resultTable
	End Function

	Public Shared Function Servizio_PrezziGetRigheListino(ByVal azienda As String, ByVal nomeServizio As String, ByVal nomeSottoServizio As String, ByVal tipo As String, ByVal codiceListino As String) As DataTable
		Dim dbp As DatabaseManager
		Dim nomeTable As String
		Dim numRec As Integer = 1
		Dim nomeListino As String
		Dim queryString As String
		Dim intValue As Int32
		Dim resultTable As DataTable = Nothing
		Dim currentRow As DataRow

		nomeTable = Costanti.TABLE_JTOPPAR
		dbp = GetConnection(nomeTable, azienda)
		dbp.Open()
		nomeListino = nomeServizio
		If Not nomeSottoServizio.Trim = "" Then
			nomeListino &= nomeSottoServizio
		End If
		' Mirrors Servizio_CostiGetRigheListino on the sale-price row table: same key composition,
		' trimmed list code and ordering by date, here topvrkdt.
		queryString = "SELECT * FROM " & nomeTable & " WHERE topvrkco ='" & SqlEscape(nomeListino) & _
						"' AND topvrkfl ='" & SqlEscape(tipo) & "' AND topvrkcl ='" & SqlEscape(codiceListino.Trim) & "' ORDER BY topvrkdt"
		intValue = dbp.ExecQueryTable(queryString, resultTable)

		If intValue <= 0 Then resultTable = Nothing

		If Not resultTable Is Nothing Then
			resultTable.Columns.Add(New DataColumn("progressivo", GetType(Int32)))
			resultTable.Columns.Add(New DataColumn("cadenza_lun", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_mar", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_mer", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_gio", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_ven", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_sab", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("cadenza_dom", GetType(Boolean)))
			resultTable.Columns.Add(New DataColumn("topvrfcp_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("topvrfcn_descr", GetType(String)))
			resultTable.Columns.Add(New DataColumn("topvrfcg_descr", GetType(String)))
			For Each currentRow In resultTable.Rows
				currentRow("progressivo") = numRec.ToString
				' Day fields topvrset_1 to topvrset_6 set the weekday columns exactly as in the
				' cost rows.
				Call setDisponibilitàCadSettimanale(CType(currentRow("topvrset_1"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("topvrset_2"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("topvrset_3"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("topvrset_4"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("topvrset_5"), Integer), currentRow)
				Call setDisponibilitàCadSettimanale(CType(currentRow("topvrset_6"), Integer), currentRow)
				If (currentRow("topvrfcp") = "P") Then currentRow("topvrfcp_descr") = "Pax"
				If (currentRow("topvrfcn") = "N") Then currentRow("topvrfcn_descr") = "Num"
				' A blank topvrfcg matches the empty-code row and yields "Forfait Iniziale".
				currentRow("topvrfcg_descr") = GetFlagCalcoloImporto(currentRow("topvrfcg"))
				numRec = numRec + 1
			Next
		End If

		Return resultTable
	End Function

#End Region 'Prezzi

#End Region  'pubbliche

#Region " Metodi statici privati "

	''' <summary>
	''' Scans the first dimension of a two-dimensional table and returns column dataIndex of the
	''' first row whose keyIndex column equals searchKey, ignoring case. Only searchKey is trimmed,
	''' so table keys are compared as written. No match returns "", and with duplicate keys the
	''' earlier row wins. A Nothing searchKey raises NullReferenceException at Trim.
	''' </summary>
	Private Shared Function searchMultiArray(ByVal currentArray As Object(,), ByVal keyIndex As Integer, _
																						 ByVal searchKey As String, ByVal dataIndex As Integer) As String

		Dim i As Integer

		For i = 0 To currentArray.GetLength(0) - 1
			If (currentArray(i, keyIndex).ToString.ToLower = searchKey.Trim.ToLower) Then
				Return currentArray(i, dataIndex).ToString
			End If
		Next
		Return ""
	End Function

	''' <summary>
	''' Doubles every apostrophe so the value stays inside the single-quoted SQL literals built by
	''' the query methods, e.g. "l'isola" becomes "l''isola". Nothing is returned unchanged, and
	''' concatenating Nothing into a query string adds no characters.
	''' </summary>
	Private Shared Function SqlEscape(ByVal value As String) As String
		If value Is Nothing Then Return value
		Return value.Replace("'", "''")
	End Function

#End Region


#Region " Variabili statiche private "

	''' <summary>
	''' Each code table below is a two-column array, code in column 0 and display text in column 1,
	''' read with keyIndex 0 and dataIndex 1; row order matters only where a code repeats.
	''' </summary>
	Private Shared _tipologie(,) As String = {{"P", "Principale"}, {"S", "Sistemazione"}, {"V", "Variante"}, _
																						{"T", "Trattamento"}, {"A", "Accessorio"}, {"U", "Supplemento"}, {"R", "Riduzione"}, _
																						{"F", "Transfer"}, {"C", "Assicurazione"}, {"Q", "Quota Auto"}, _
																						{"D", "Andata"}, {"I", "Ritorno"}}
	Private Shared _flagPrezzo(,) As String = {{"E", "Esposto"}, {"X", "Esposto X M/R"}, {"Q", "Quota"}, _
																						 {"A", "Quota X M/R"}, {"C", "Cumula Ricavo su Q"}, {"U", "Cumula Ricavo X M/R su Q"}, _
																						 {"M", "Cumula costo su QU"}, {"L", "Cumula costo su QU"}, {"O", "Cumula costo X M/R su Q"}}
	Private Shared _flagStampaConferma(,) As String = {{"S", "1 Riga"}, {"N", "No"}, {"2", "2 Righe"}, _
																										 {"D", "Vouc+1 Riga"}, {"T", "VOU+1R+SI+TR"}, {"R", "VOUC+SIS+TRA"}, _
																										 {"E", "SER+1 RIGA"}, {"F", "SER+1R+SI+TR"}, {"G", "SER+SIS+TRA"}}
	Private Shared _flagTipoPagamento(,) As String = {{"O", "Operatore"}, {"P", "Acconto"}}
	Private Shared _flagStatPax(,) As String = {{"G", "Giorni"}, {"S", "Notti"}, {"E", "Servizio"}}
	Private Shared _flagInizio(,) As String = {{"P", "Inizio Preferenziale"}, {"M", "Inizio Preferenziale"}, {"O", "Inizio Obbligatorio"}, _
																						 {"S", "Soggiorno con inizio e durata fisso"}, {"F", "Viaggio con inizio e durata fisso"}, {"T", "Trasporto"}}
	''' <summary>
	''' The row keyed "3" is the fallback of GetFlagCumulabilità; without it, unknown codes would
	''' return "".
	''' </summary>
	Private Shared _flagCumulabilità(,) As String = {{"1", "1-(PF_LA+SP)(VL+SP)(PP+SP)"}, {"2", "2-(PF_LA+PP+SP)(VL+PP+SP)"}, _
																											 {"3", "3-(PF_LA+VL+PP+SP)"}, {"4", "4-(PF_LA)(LA+VL)(LA+PP)(LA+SP)"}, _
																											 {"5", "5-(PF_LA+PP)(LA+VL+PP)(LA+PP+SP)"}}
	''' <summary>
	''' The "N" row is the fallback of GetFlagGestioneWeb for unknown or blank codes.
	''' </summary>
	Private Shared _flagGestioneWeb(,) As String = {{"X", "NO"}, {"N", "BOOKING"}, {"W", "WEB"}, {"S", "BOOK+WEB"}}
	Private Shared _flagGiornoPref(,) As String = {{"L", "Lunedì"}, {"M", "Martedì"}, {"E", "Mercoledì"}, _
																									 {"G", "Giovedì"}, {"V", "Venerdì"}, {"S", "Sabato"}, {"D", "Domenica"}}
	Private Shared _flagDisponibilità(,) As String = {{"T", "Intero Periodo"}, {"I", "Inizio Periodo"}, {"F", "Fine Periodo"}, {"N", "Inizio+fine Periodo"}}
	Private Shared _flagDipRiferiti(,) As String = {{"F", "Date e fattori"}, {"D", "Solo date"}}
	''' <summary>
	''' The row with the empty code is what a blank or whitespace flag matches, since
	''' searchMultiArray trims the search key to "".
	''' </summary>
	Private Shared _flagCalcoloImporto(,) As String = {{"G", "Giorni"}, {"N", "Notti"}, {"S", "Sett. Fissa"}, {"D", "Sett. Divisibile"}, _
																											{"P", "Sett. Periodo"}, {"", "Forfait Iniziale"}, {"F", "Forfait Finale"}, {"A", "Forfait Massimo"}, _
																											{"M", "Forfait Minimo"}, {"C", "Forfait Cumulato"}}

#End Region 'variabili

End Class
