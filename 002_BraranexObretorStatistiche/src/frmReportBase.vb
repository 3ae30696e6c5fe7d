' Builds a Crystal Reports record selection formula from the filter panel, loads the chosen report
' file, connects its tables and subreport tables, and shows it in the viewer. Derived forms
' override creaPannelloFiltri, setReportFiles and getFiltro, and getFiltro builds each clause with
' the protected helpers getFiltroData, getFiltroText and getFiltroSingoloText. A click on one of
' the panel's three report buttons runs showReport. It calls creaFiltroReport to group the
' clauses, merges them with the formula stored in the file and any period join, sets formula
' fields, logs the run and then clears the filter records kept by ComparaFiltri. SetReportIndex
' must run before a click so that the report file names are set, and SetReportPeriodo decides
' whether date filters also cover the previous year.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports DevComponents.DotNetBar
Imports Braranex.Obretor.DataAccess
Imports Braranex.Obretor.Common



Public Class frmReportBase
#Region "Private vars"
    ''' <summary>
    ''' Created when the filter splitter starts to expand or collapse and disposed when it finishes,
    ''' so it lives across two separate events and has to be a field.
    ''' </summary>
    Protected _frmFreezer As FormFreezer = Nothing
    ''' <summary>
    ''' Report file names relative to the application directory. The setReportFiles override fills
    ''' them, and btnShowReport_Clicked picks one of them by the button that was pressed.
    ''' </summary>
    Protected _reportFileGrafico As String
    Protected _reportFileDettaglio As String
    Protected _reportFileRiepilogo As String
    ''' <summary>
    ''' Set by SetReportIndex just before setReportFiles runs, so overrides can choose the file
    ''' names from it.
    ''' </summary>
    Protected _reportIndex As Integer
    ''' <summary>
    ''' When True, getFiltroData ORs every date range with the same range shifted back one year.
    ''' </summary>
    Protected _flagPeriodo As Boolean
    ''' <summary>
    ''' Replaced on every showReport call and disposed on close. The viewer is bound to whichever
    ''' instance is current.
    ''' </summary>
    Protected _rptDocument As New ReportDocument
    Private _dbPath As String = Nothing
    ''' <summary>
    ''' Parallel arrays of table and field names that ComparaFiltri has already seen. NumeroFiltro
    ''' is the next free slot and grows with every call.
    ''' </summary>
    Dim FiltriNomeTabella(), FiltriNomeCampo() As String
    Dim NumeroFiltro As Integer
    ''' <summary>
    ''' Passed by reference to getFiltro, so the most recent call leaves here whether its table and
    ''' field pair had already been seen.
    ''' </summary>
    Dim Utilizzato As Boolean

#End Region

    Protected Property DatabasePath() As String
        Get
            Return _dbPath
        End Get

        Set(ByVal value As String)
            _dbPath = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a Crystal formula date literal. For 15/03/2009 it gives "date(2009,3,15)", and with
    ''' AnnoPrec it gives "date(2008,3,15)", the same day one year earlier.
    ''' </summary>
    Protected Function convertiData(ByVal sourceDate As Date, Optional ByVal AnnoPrec As Boolean = False) As String
        'funziona anche al contrario tolgo AnnoPrec ed converto la data
        Dim anno As Integer
        If AnnoPrec = False Then
            convertiData = "date(" & sourceDate.Year.ToString() & "," & sourceDate.Month.ToString() & "," & sourceDate.Day.ToString() & ")"
        Else
            ' Only the year is swapped, so a leap day in the source year has no match in a
            ' non-leap previous year, and the day and month text of the date is checked for that
            ' case.
            anno = sourceDate.Year - 1 'uno dei due anni può essere bisestile
            If System.DateTime.IsLeapYear(anno) = False Then
                ' The check reads the first five characters of the date's default string form, so
                ' it matches only when that form begins with day and month.
                If Mid(sourceDate.ToString, 1, 5) = "29/02" Then
                    'porta il 29/02 al 28/02
                    sourceDate = CDate("28/02/" & Mid(anno.ToString, 3, 2))
                End If
            Else
                ' When the previous year is a leap year, 28 February is moved to the 29th, so a
                ' range ending on the last day of February also covers the leap day.
                If Mid(sourceDate.ToString, 1, 5) = "28/02" Then
                    'porta il 28/02 al 29/02
                    sourceDate = CDate("29/02/" & Mid(anno.ToString, 3, 2))
                End If
            End If
            ' The year comes from anno, while month and day come from the date that may have been
            ' adjusted.
            convertiData = "date(" & anno.ToString() & "," & sourceDate.Month.ToString() & "," & sourceDate.Day.ToString() & ")"
        End If
    End Function
    ''' <summary>
    ''' Builds a date range clause on {nomeTabella.nomeCampo}, where each bound is either a date
    ''' string or the blank placeholder. A blank bound leaves that side open, and two blank bounds
    ''' give an empty string. For 01/12/2008 to 01/01/2009 without a period the result is
    ''' "({t.c}&lt;=date(2009,1,1) AND {t.c}&gt;=date(2008,12,1))".
    ''' </summary>
    Protected Function getFiltroData(ByVal nomeTabella As String, ByVal nomeCampo As String, ByVal fromDate As String, ByVal toDate As String) As String
        Dim newfromDate As Date
        Dim newtoDate As Date
        Dim NewFiltro As String
        ' Marks a bound that holds no date. Only values equal to it after trimming count as blank,
        ' and any other text goes through the Date conversions below.
        Dim NvlData As String = "/  /"
        Dim filtro As String
        toDate = toDate.Trim
        fromDate = fromDate.Trim
        If fromDate = NvlData And toDate = NvlData Then
            getFiltroData = ""
        Else
            If fromDate <> NvlData Then
                ' Each given bound is converted to Date and back to a two-digit-year string, and
                ' CDate then parses it again for convertiData, so the text has to parse both ways.
                newfromDate = fromDate
                fromDate = newfromDate.ToString("dd/MM/yy")
            End If
            If toDate <> NvlData Then
                newtoDate = toDate
                toDate = newtoDate.ToString("dd/MM/yy")
            End If
            ' In period mode each range appears twice, once as entered and once one year earlier,
            ' joined with OR. With the example dates the second half uses date(2008,1,1) and
            ' date(2007,12,1).
            If _flagPeriodo Then

                'bisogna considerare anche il periodo precedente per esempio dal 01/12/2008 al 01/01/2009
                'il filtro dovrà essere fatto così 
                ' (({tabella.campo}<= date(2009,1,1) or {tabella.campo}<= date(2008,1,1)) and
                ' ({tabella.campo}>= date(2009,12,1) or {tabella.campo}>= date(2008,12,1)))
                If fromDate = NvlData Then
                    ' When only the upper bound is given, both sides of the OR are upper limits,
                    ' so in practice the earlier limit adds no rows.
                    filtro = "(({" & nomeTabella & "." & nomeCampo & "}<=" & convertiData(CDate(toDate), False)
                    NewFiltro = filtro & " OR {" & nomeTabella & "." & nomeCampo & "}<=" & convertiData(CDate(toDate), True) & "))"
                Else
                    If toDate = NvlData Then
                        filtro = "(({" & nomeTabella & "." & nomeCampo & "}>=" & convertiData(CDate(fromDate), False) & ")"
                        NewFiltro = filtro & " OR ({" & nomeTabella & "." & nomeCampo & "}>=" & convertiData(CDate(fromDate), True) & "))"
                    Else
                        filtro = "(({" & nomeTabella & "." & nomeCampo & "}<=" & convertiData(CDate(toDate), False)
                        filtro = filtro & " AND {" & nomeTabella & "." & nomeCampo & "}>=" & convertiData(CDate(fromDate), False) & ")"
                        NewFiltro = filtro & " OR ({" & nomeTabella & "." & nomeCampo & "}<=" & convertiData(CDate(toDate), True)
                        NewFiltro = NewFiltro & " AND {" & nomeTabella & "." & nomeCampo & "}>=" & convertiData(CDate(fromDate), True) & "))"
                    End If
                End If
                getFiltroData = NewFiltro
            Else
                If fromDate = NvlData Then
                    filtro = "({" & nomeTabella & "." & nomeCampo & "}<=" & convertiData(CDate(toDate), False) & ")"
                ElseIf toDate = NvlData Then
                    filtro = "({" & nomeTabella & "." & nomeCampo & "}>=" & convertiData(CDate(fromDate), False) & ")"
                Else
                    filtro = "({" & nomeTabella & "." & nomeCampo & "}<=" & convertiData(CDate(toDate), False)
                    filtro = filtro & " AND {" & nomeTabella & "." & nomeCampo & "}>=" & convertiData(CDate(fromDate), False) & ")"
                End If
                getFiltroData = filtro
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds a text range clause as a &gt;= / &lt;= pair, or a &lt;&gt; clause when either value
    ''' contains "&lt;&gt;". It also reports through Utilizzato whether this table and field pair
    ''' was already filtered since the last LiberaRisorse, which getFiltro passes back for
    ''' combining.
    ''' </summary>
    Protected Function getFiltroText(ByVal nomeTabella As String, ByVal nomeCampo As String, ByVal fromValue As String, ByVal toValue As String, ByRef Utilizzato As Boolean) As String
        Dim filtro As String = ""
        Dim NvlText As String = ""
        Dim valueNotEqual As Boolean
        ' ComparaFiltri records the pair even when both values are blank and the result is empty,
        ' so the order of calls affects later results.
        Utilizzato = ComparaFiltri(nomeTabella, nomeCampo)
        fromValue = fromValue.Trim
        toValue = toValue.Trim
        If fromValue = NvlText And toValue = NvlText Then
            getFiltroText = ""
        Else
            valueNotEqual = False
            ' "<>" in either value switches to a single not-equal clause. fromValue wins when both
            ' are given, and the "<>" marker is stripped out of the literal.
            If InStr(fromValue, "<>") > 0 Or InStr(toValue, "<>") > 0 Then valueNotEqual = True
            If Not valueNotEqual Then
                ' The special empty-value keyword is compared without regard to case and becomes a
                ' comparison with the empty string, not with the keyword text.
                If fromValue.ToUpper = Globals.FILTRO_VALUE_EMPTY.ToUpper Then
                    filtro = " {" & nomeTabella & "." & nomeCampo & "} >= ''"
                Else
                    ' Embedded double quotes are doubled so that the value stays one Crystal
                    ' string literal. For example, Ab"c becomes "Ab""c".
                    If fromValue <> NvlText Then filtro = " {" & nomeTabella & "." & nomeCampo & "} >= " & """" & fromValue.Replace("""", """""") & """"
                End If
                If toValue.ToUpper = Globals.FILTRO_VALUE_EMPTY.ToUpper Then
                    filtro = filtro & " AND {" & nomeTabella & "." & nomeCampo & "} <= ''"
                Else
                    If toValue <> NvlText Then filtro = filtro & " AND {" & nomeTabella & "." & nomeCampo & "} <= " & """" & toValue.Replace("""", """""") & """"
                End If
                ' With only an upper bound the text starts with " AND ". Cutting four characters
                ' leaves " {t.c} <= ...", with one leading space.
                If filtro.StartsWith(" AND ") Then filtro = filtro.Substring(4)
            Else
                If fromValue <> NvlText Then
                    filtro = " {" & nomeTabella & "." & nomeCampo & "} <> " & """" & fromValue.Replace("<>", "").Replace("""", """""") & """"
                Else
                    If toValue <> NvlText Then filtro = " {" & nomeTabella & "." & nomeCampo & "} <> " & """" & toValue.Replace("<>", "").Replace("""", """""") & """"
                End If
            End If
            valueNotEqual = False
            getFiltroText = filtro
        End If
    End Function
    ''' <summary>
    ''' Returns True when the table and field pair is already in the arrays, and otherwise records
    ''' it and returns False. Every call grows both arrays by one slot with ReDim Preserve and moves
    ''' NumeroFiltro forward.
    ''' </summary>
    Public Function ComparaFiltri(ByVal nomeTabella As String, ByVal nomeCampo As String) As Boolean
        'Ricerca se un data table esiste con un nome di colonna
        Dim x As Integer
        Dim IndicePosizione = -1
        ' The arrays are resized to NumeroFiltro + 1 elements before the search, so the slot about
        ' to be written always exists.
        ReDim Preserve FiltriNomeTabella(NumeroFiltro)
        ReDim Preserve FiltriNomeCampo(NumeroFiltro)
        For x = 0 To FiltriNomeTabella.Length - 1
            If FiltriNomeTabella(x) = nomeTabella Then
                If FiltriNomeCampo(x) = nomeCampo Then
                    ' Se sono uguali salva la posizione
                    IndicePosizione = x
                End If
            End If
        Next
        ' A new pair goes into the slot at NumeroFiltro. When the pair was found, that slot stays
        ' Nothing and only the counter moves on.
        If IndicePosizione = -1 Then
            FiltriNomeTabella(NumeroFiltro) = nomeTabella
            FiltriNomeCampo(NumeroFiltro) = nomeCampo
            NumeroFiltro = NumeroFiltro + 1
            Return False
        Else
            If FiltriNomeCampo(IndicePosizione) = nomeCampo Then
                NumeroFiltro = NumeroFiltro + 1
                Return True
            Else
                FiltriNomeTabella(NumeroFiltro) = nomeTabella
                FiltriNomeCampo(NumeroFiltro) = nomeCampo
                NumeroFiltro = NumeroFiltro + 1
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds an equality clause with doubled quotes. A blank value or the empty-value keyword
    ''' gives an empty string, so that control adds no condition.
    ''' </summary>
    Protected Function getFiltroSingoloText(ByVal nomeTabella As String, ByVal nomeCampo As String, ByVal value As String) As String
        Dim filtro As String = ""
        Dim NvlText As String = ""
        value = value.Trim
        If value <> NvlText AndAlso value.ToUpper <> Globals.FILTRO_VALUE_EMPTY.ToUpper Then
            filtro = " {" & nomeTabella & "." & nomeCampo & "} = " & """" & value.Replace("""", """""") & """"
        End If
        getFiltroSingoloText = filtro
    End Function

    ''' <summary>
    ''' Joins the six controls' clauses in order, using OR after a control whose pair was already
    ''' used and AND otherwise, with no grouping parentheses.
    ''' </summary>
    Private Function creaFiltroReport_old() As String
        Dim filtro As String = ""
        Dim singoloFiltro As String = ""
        singoloFiltro = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro1, Utilizzato)
        If singoloFiltro <> "" Then
            filtro = singoloFiltro
        End If
        singoloFiltro = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro2, Utilizzato)
        If singoloFiltro <> "" Then
            If filtro = "" Then
                filtro = singoloFiltro
            Else
                If Utilizzato = True Then
                    filtro = filtro & " OR " & singoloFiltro
                Else
                    filtro = filtro & " AND " & singoloFiltro
                End If
            End If
        End If
        singoloFiltro = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro3, Utilizzato)
        If singoloFiltro <> "" Then
            If filtro = "" Then
                filtro = singoloFiltro
            Else
                If Utilizzato = True Then
                    filtro = filtro & " OR " & singoloFiltro
                Else
                    filtro = filtro & " AND " & singoloFiltro
                End If
            End If
        End If
        singoloFiltro = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro4, Utilizzato)
        If singoloFiltro <> "" Then
            If filtro = "" Then
                filtro = singoloFiltro
            Else
                If Utilizzato = True Then
                    filtro = filtro & " OR " & singoloFiltro
                Else
                    filtro = filtro & " AND " & singoloFiltro
                End If
            End If
        End If
        singoloFiltro = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro5, Utilizzato)
        If singoloFiltro <> "" Then
            If filtro = "" Then
                filtro = singoloFiltro
            Else
                If Utilizzato = True Then
                    filtro = filtro & " OR " & singoloFiltro
                Else
                    filtro = filtro & " AND " & singoloFiltro
                End If
            End If
        End If
        singoloFiltro = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro6, Utilizzato)
        If singoloFiltro <> "" Then
            If filtro = "" Then
                filtro = singoloFiltro
            Else
                If Utilizzato = True Then
                    filtro = filtro & " OR " & singoloFiltro
                Else
                    filtro = filtro & " AND " & singoloFiltro
                End If
            End If
        End If
        Return filtro
    End Function

    ''' <summary>
    ''' Groups the clauses by the text shown in each control's filter combo. Clauses with the same
    ''' name are ORed inside one pair of parentheses, and the groups are ANDed together. Controls
    ''' that return an empty clause are skipped.
    ''' </summary>
    Private Function creaFiltroReport() As String
        Dim filtro As String = ""
        Dim SingoloFiltro1 As String = ""
        Dim SingoloFiltro2 As String = ""
        Dim SingoloFiltro3 As String = ""
        Dim SingoloFiltro4 As String = ""
        Dim SingoloFiltro5 As String = ""
        Dim SingoloFiltro6 As String = ""
        ' Holds one row per non-empty clause, with the combo text in nome and the clause in
        ' filtro, so that the rows can be sorted and grouped below.
        Dim dt As New DataTable("filtro")
        Dim dc As DataColumn

        dc = New DataColumn()
        dc.DataType = GetType(String)
        dc.ColumnName = "nome"
        dt.Columns.Add(dc)
        dc = New DataColumn()
        dc.DataType = GetType(String)
        dc.ColumnName = "filtro"
        dt.Columns.Add(dc)

        SingoloFiltro1 = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro1, Utilizzato)
        If SingoloFiltro1 <> "" Then
            Dim r As DataRow
            r = dt.NewRow
            r("nome") = DG_PannelloFiltri.DG_ControlloFiltro1.DG_Cmb_Filtro.Text
            r("filtro") = SingoloFiltro1
            dt.Rows.Add(r)
        End If
        SingoloFiltro2 = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro2, Utilizzato)
        If SingoloFiltro2 <> "" Then
            Dim r As DataRow
            r = dt.NewRow
            r("nome") = DG_PannelloFiltri.DG_ControlloFiltro2.DG_Cmb_Filtro.Text
            r("filtro") = SingoloFiltro2
            dt.Rows.Add(r)
        End If
        SingoloFiltro3 = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro3, Utilizzato)
        If SingoloFiltro3 <> "" Then
            Dim r As DataRow
            r = dt.NewRow
            r("nome") = DG_PannelloFiltri.DG_ControlloFiltro3.DG_Cmb_Filtro.Text
            r("filtro") = SingoloFiltro3
            dt.Rows.Add(r)
        End If
        SingoloFiltro4 = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro4, Utilizzato)
        If SingoloFiltro4 <> "" Then
            Dim r As DataRow
            r = dt.NewRow
            r("nome") = DG_PannelloFiltri.DG_ControlloFiltro4.DG_Cmb_Filtro.Text
            r("filtro") = SingoloFiltro4
            dt.Rows.Add(r)
        End If
        SingoloFiltro5 = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro5, Utilizzato)
        If SingoloFiltro5 <> "" Then
            Dim r As DataRow
            r = dt.NewRow
            r("nome") = DG_PannelloFiltri.DG_ControlloFiltro5.DG_Cmb_Filtro.Text
            r("filtro") = SingoloFiltro5
            dt.Rows.Add(r)
        End If
        SingoloFiltro6 = getFiltro(DG_PannelloFiltri.DG_ControlloFiltro6, Utilizzato)
        If SingoloFiltro6 <> "" Then
            Dim r As DataRow
            r = dt.NewRow
            r("nome") = DG_PannelloFiltri.DG_ControlloFiltro6.DG_Cmb_Filtro.Text
            r("filtro") = SingoloFiltro6
            dt.Rows.Add(r)
        End If
        Dim drs() As DataRow

        ' Sorting by nome in descending order puts rows with the same name next to each other. The
        ' loop depends on that to know where a group ends.
        drs = dt.Select("", "nome desc")
        Dim PrecValore As String = ""
        ' Trace with rows B:y, A:x, A:z after sorting. i=0 gives " (y", closed at once because the
        ' next name differs. i=1 appends " and ( x" and leaves it open. i=2 appends " or z" and
        ' closes it because it is the last row, giving "(y) and ( x or z)".
        For i As Integer = 0 To drs.GetUpperBound(0)
            Dim Att_valore As String = drs(i)("nome")
            ' When the name repeats, the clause is ORed into the open group, which is closed if
            ' the next name differs or if this is the last row.
            If PrecValore = Att_valore Then
                filtro = filtro & " or " & drs(i)("filtro")
                If i + 1 <= drs.GetUpperBound(0) Then
                    If drs(i + 1)("nome") <> Att_valore Then filtro = filtro & ")"
                Else
                    filtro = filtro & ")"
                End If
            Else
                ' The first row opens the first group without a leading "and". When it is the only
                ' row, it is wrapped and closed right away.
                If i = 0 Then
                    If drs.GetUpperBound(0) > 0 Then
                        filtro = " (" & drs(i)("filtro")
                        If i + 1 <= drs.GetUpperBound(0) Then
                            If drs(i + 1)("nome") <> Att_valore Then filtro = filtro & ")"
                        End If
                    Else
                        filtro = " (" & drs(i)("filtro") & ")"
                    End If
                Else
                    filtro = filtro & " and ( " & drs(i)("filtro")
                    If i + 1 <= drs.GetUpperBound(0) Then
                        If drs(i + 1)("nome") <> Att_valore Then filtro = filtro & ")"
                    Else
                        filtro = filtro & ")"
                    End If
                End If
            End If
            PrecValore = Att_valore

        Next
        ' Trimming removes the leading space added with the first group. With no rows the loop
        ' does not run and an empty string is returned.
        filtro = filtro.Trim
        dt.Dispose()
        Array.Clear(drs, 0, drs.Length)
        Return filtro
    End Function

    Private Sub frmShowReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SuspendLayout()

        ' The derived form builds its filter controls before the report button event is wired, so
        ' the handler never sees a panel that is not ready.
        creaPannelloFiltri()
        AddHandler DG_PannelloFiltri.BtnReport_Clicked, AddressOf btnShowReport_Clicked

        Me.ResumeLayout()
    End Sub

    Private Sub frmShowReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not _rptDocument Is Nothing Then
            ' The current report document is released when the form closes, as showReport does
            ' before it loads a new one.
            _rptDocument.Dispose()
        End If
    End Sub

    Private Sub splitterFiltri_ExpandedChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles splitterFiltri.ExpandedChanging
        If _frmFreezer Is Nothing Then
            _frmFreezer = New FormFreezer(Me, True)
        End If
    End Sub
    Private Sub splitterFiltri_ExpandedChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles splitterFiltri.ExpandedChanged
        If Not _frmFreezer Is Nothing Then
            _frmFreezer.Dispose()
            _frmFreezer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the report that matches the button passed as sender. A sender that matches none of the
    ''' three buttons only collapses the filter panel.
    ''' </summary>
    Private Sub btnShowReport_Clicked(ByVal sender As Object)
        Me.Cursor = Cursors.WaitCursor

        ' Layout is frozen while the filter panel collapses and the report loads, and Using
        ' releases the freezer even if showReport throws. The wait cursor is not reset in that
        ' case.
        Using frmFreezer As New FormFreezer(Me, True)
            splitterFiltri.Expanded = False
            If sender Is DG_PannelloFiltri.btnDettaglio Then showReport(_reportFileDettaglio)
            If sender Is DG_PannelloFiltri.btnGrafico Then showReport(_reportFileGrafico)
            If sender Is DG_PannelloFiltri.btnRiepilogo Then showReport(_reportFileRiepilogo)
        End Using

        Me.Cursor = Cursors.Default
    End Sub

    Public Sub esegui(ByVal comando As String)

    End Sub


    ''' <summary>
    ''' Hook for derived forms: returns the clause for one filter control and sets Utilizzato. The
    ''' base version returns an empty string, so without an override every report runs unfiltered by
    ''' the panel.
    ''' </summary>
    Protected Overridable Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean) As String
        Return ""
    End Function


    Protected Overridable Sub creaPannelloFiltri()

    End Sub

    ''' <summary>
    ''' Hook that sets the three report file fields, usually from _reportIndex. It runs only through
    ''' SetReportIndex.
    ''' </summary>
    Protected Overridable Sub setReportFiles()

    End Sub

    ''' <summary>
    ''' The index is stored before setReportFiles runs, so the override already sees the new value.
    ''' </summary>
    Public Sub SetReportIndex(ByVal reportIndex As Integer)
        Me._reportIndex = reportIndex

        setReportFiles()
    End Sub
    Public Sub SetReportPeriodo(ByVal flagPeriodo As Boolean)
        _flagPeriodo = flagPeriodo
    End Sub

    ''' <summary>
    ''' Loads reportFile from the application directory and connects its tables and subreport
    ''' tables. It builds the final selection formula, sets the title, statistic-type and tax
    ''' formula fields, logs the run and binds the result to the viewer.
    ''' </summary>
    Private Sub showReport(ByVal reportFile As String)
        Dim TipoStat As String
        Dim TableLogOnInfo As TableLogOnInfo
        Dim NewTableLogOnInfo As TableLogOnInfo
        Dim rptsubreport As ReportDocument
        Dim subreport As SubreportObject
        Dim RecFormula As String
        Dim Table As Table
        Dim Table1 As Table
        Dim Table2 As Table
        Dim cnInfo As TableLogOnInfo
        Dim j As Integer
        Dim h As Integer
        Dim sottoreportNdx As Integer
        Dim sottoreportIndex As Integer
        Dim objSection As CrystalDecisions.CrystalReports.Engine.Section
        Dim FiltroCodStat As String
        Dim ExistPeriodoTable As Boolean = False
        Dim FiltroAggiuntivo As Integer = 0
        ' FlagTasse is set to 1 when taxes are excluded and to 0 when they are included. Only
        ' report files whose names start with "big" receive it.
        If DG_PannelloFiltri.CkbEscTasse.Checked = True Then FiltroAggiuntivo = 1
        ' The user filter is built before the document is loaded. During this call getFiltro
        ' records pairs through ComparaFiltri, and LiberaRisorse clears them near the end.
        RecFormula = creaFiltroReport()
        If Not _rptDocument Is Nothing Then _rptDocument.Dispose()
        _rptDocument = New ReportDocument()

        _rptDocument.Load(My.Application.Info.DirectoryPath & "\" & reportFile)
        'Esamina se il report ha il filtro periodo
        For h = 0 To _rptDocument.Database.Tables.Count - 1 Step 1
            If _rptDocument.Database.Tables(h).Name.ToLower = "periodo" Then
                ExistPeriodoTable = True
            End If
        Next

        ' Main tables are pointed at DatabasePath, used both as server and database name. Tables
        ' that use the workbook in the startup folder get the second logon info.
        TableLogOnInfo = New TableLogOnInfo
        TableLogOnInfo.ConnectionInfo.ServerName = DatabasePath
        TableLogOnInfo.ConnectionInfo.DatabaseName = DatabasePath
        NewTableLogOnInfo = New TableLogOnInfo
        NewTableLogOnInfo.ConnectionInfo.ServerName = Application.StartupPath & "\openet.xls"
        NewTableLogOnInfo.ConnectionInfo.DatabaseName = Application.StartupPath & "\openet.xls"
        ' The branch depends on how many tables the report has. One table, or two tables whose
        ' second is Periodo or Tratte, all use DatabasePath. Another second table, or the third of
        ' three, uses the workbook. With four or more tables no logon info is applied here.
        Select Case _rptDocument.Database.Tables.Count - 1
            Case 0
                Table = _rptDocument.Database.Tables(0)
                Table.ApplyLogOnInfo(TableLogOnInfo)
            Case 1
                If _rptDocument.Database.Tables(1).Name = "Periodo" Then
                    Table = _rptDocument.Database.Tables(0)
                    Table.ApplyLogOnInfo(TableLogOnInfo)
                    Table1 = _rptDocument.Database.Tables(1)
                    Table1.ApplyLogOnInfo(TableLogOnInfo)
                Else
                    If _rptDocument.Database.Tables(1).Name = "Tratte" Then
                        Table = _rptDocument.Database.Tables(0)
                        Table.ApplyLogOnInfo(TableLogOnInfo)
                        Table1 = _rptDocument.Database.Tables(1)
                        Table1.ApplyLogOnInfo(TableLogOnInfo)
                    Else
                        Table = _rptDocument.Database.Tables(0)
                        Table.ApplyLogOnInfo(TableLogOnInfo)
                        Table2 = _rptDocument.Database.Tables(1)
                        Table2.ApplyLogOnInfo(NewTableLogOnInfo)
                    End If
                End If
            Case 2
                Table = _rptDocument.Database.Tables(0)
                Table.ApplyLogOnInfo(TableLogOnInfo)
                Table1 = _rptDocument.Database.Tables(1)
                Table1.ApplyLogOnInfo(TableLogOnInfo)
                Table2 = _rptDocument.Database.Tables(2)
                Table2.ApplyLogOnInfo(NewTableLogOnInfo)
        End Select

        '  Imposta la connessione delle tabelle dei subreport.

        For sottoreportNdx = 0 To _rptDocument.ReportDefinition.Sections.Count - 1
            For sottoreportIndex = 0 To _rptDocument.ReportDefinition.Sections(sottoreportNdx).ReportObjects.Count - 1
                objSection = _rptDocument.ReportDefinition.Sections(sottoreportNdx)
                If objSection.ReportObjects(sottoreportIndex).Kind = ReportObjectKind.SubreportObject Then
                    subreport = DirectCast(objSection.ReportObjects(sottoreportIndex), SubreportObject)
                    rptsubreport = subreport.OpenSubreport(subreport.SubreportName)
                    For j = 0 To rptsubreport.Database.Tables.Count - 1
                        cnInfo = New TableLogOnInfo
                        ' Each subreport table is looked for in the startup folder under the
                        ' lowercased database name of its connection, or under the server name
                        ' when the database name is empty.
                        If rptsubreport.DataSourceConnections.Item(j).DatabaseName.ToLower <> "" Then
                            cnInfo.ConnectionInfo.ServerName = Application.StartupPath & "\" & rptsubreport.DataSourceConnections.Item(j).DatabaseName.ToLower
                        Else
                            cnInfo.ConnectionInfo.ServerName = Application.StartupPath & "\" & rptsubreport.DataSourceConnections.Item(j).ServerName.ToLower

                        End If
                        rptsubreport.Database.Tables(j).ApplyLogOnInfo(cnInfo)
                    Next
                End If
                objSection = Nothing
            Next
        Next
        ' When the report has a period table, the join {obretor.id} = {periodo.id} always comes
        ' first. The user filter and then the formula already stored in the report follow it, each
        ' in parentheses when present.
        If RecFormula = "" Then
            If ExistPeriodoTable Then
                If _rptDocument.RecordSelectionFormula = "" Then
                    _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id})"
                Else
                    _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id}) and (" & _rptDocument.RecordSelectionFormula & ")"
                End If
            End If
        Else
            If ExistPeriodoTable Then
                If _rptDocument.RecordSelectionFormula = "" Then
                    _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id}) and (" & RecFormula & ")"

                Else
                    _rptDocument.RecordSelectionFormula = "({obretor.id} = {periodo.id}) and (" & RecFormula & ") and (" & _rptDocument.RecordSelectionFormula & ")"

                End If
            Else
                ' Without the period table the user filter is joined to the formula stored in the file.
                If _rptDocument.RecordSelectionFormula = "" Then
                    _rptDocument.RecordSelectionFormula = RecFormula
                Else
                    _rptDocument.RecordSelectionFormula = "(" & RecFormula & ") and (" & _rptDocument.RecordSelectionFormula & ")"
                End If
            End If
        End If
        ' The title is sent as a Crystal string literal in single quotes, so any single quotes in
        ' the text are doubled.
        _rptDocument.DataDefinition.FormulaFields("titolo").Text = "'" & DG_PannelloFiltri.txtTitoloReport.Text.Trim.Replace("'", "''") & "'"

        TipoStat = ""
        Try
            ' SelectedItem is Nothing when no code is chosen. ToString then throws, the Catch
            ' hides it, and TipoStat stays empty so the tipostat formula keeps the value from the
            ' report file.
            FiltroCodStat = DG_PannelloFiltri.CmbCodStat.SelectedItem.ToString
            ' Maps Rag1 to Rag4 to "1" to "4" and keeps "Stat" as it is. Any other item leaves
            ' TipoStat empty.
            If FiltroCodStat = "Rag1" Then
                TipoStat = "1"
            ElseIf FiltroCodStat = "Rag2" Then
                TipoStat = "2"
            ElseIf FiltroCodStat = "Rag3" Then
                TipoStat = "3"
            ElseIf FiltroCodStat = "Rag4" Then
                TipoStat = "4"
            ElseIf FiltroCodStat = "Stat" Then
                TipoStat = "Stat"
            End If
        Catch ex As Exception

        End Try
        If TipoStat <> "" Then _rptDocument.DataDefinition.FormulaFields("tipostat").Text = "'" & TipoStat & "'"
        ' Only report files whose names start with "big" get the FlagTasse field, so other report
        ' files are not asked for a formula they may not have.
        If Mid(reportFile, 1, 3) = "big" Then _rptDocument.DataDefinition.FormulaFields("FlagTasse").Text = CStr(FiltroAggiuntivo)

        ' Each run appends a block to the log with the time, the file, the final formula, the
        ' statistic code and the tax choice, which shows exactly what was sent to the report.
        ScriviLog("*****************************************")
        ScriviLog("Data: " & My.Computer.Clock.LocalTime.ToString)
        ScriviLog("Report: " & reportFile)
        ScriviLog("Formula: " & _rptDocument.RecordSelectionFormula)
        If TipoStat <> "" Then ScriviLog("Codice Statistico: " & TipoStat)
        If FiltroAggiuntivo = 0 Then
            ScriviLog("Tasse: Incluse")
        Else
            ScriviLog("Tasse: Escluse")
        End If

        ScriviLog("*****************************************")
        ' Clears the filter bookkeeping once the formula is final, so the next build starts
        ' without matching pairs from this run.
        LiberaRisorse()
        CrystalReportViewer1.ReportSource = _rptDocument
    End Sub
    ''' <summary>
    ''' Opens Statistiche.log in the application directory in append mode for each line and closes
    ''' it right away. Each call is therefore one open, write and close.
    ''' </summary>
    Public Sub ScriviLog(ByVal testo As String)
        Dim objWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(My.Application.Info.DirectoryPath & "\Statistiche.log", True)
        objWriter.WriteLine(testo)
        objWriter.Close()
    End Sub
    ''' <summary>
    ''' Sets every recorded table and field name to Nothing, so ComparaFiltri no longer matches
    ''' names from earlier runs. The arrays keep their length and NumeroFiltro keeps its value.
    ''' </summary>
    Public Sub LiberaRisorse()
        Array.Clear(FiltriNomeTabella, 0, FiltriNomeTabella.Length)
        Array.Clear(FiltriNomeCampo, 0, FiltriNomeCampo.Length)

    End Sub
End Class
