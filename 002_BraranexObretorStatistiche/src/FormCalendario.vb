' Lets the user pick a date on a month calendar. When DG_RicercaDate is True, the chosen date is
' passed back as text in DG_VariabiliComuni.ValoreDelCampoDiRicerca, formatted with FormatoData.
Imports Braranex.Obretor.DataAccess

Public Class FormCalendario
    ''' <summary>
    ''' When False, the date is neither written back nor does picking a date close the form.
    ''' </summary>
    Public DG_RicercaDate As Boolean = False
    Public FormatoData As String = "dd/MM/yy"

    Private Sub MonthCalendar1_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        If DG_RicercaDate = True Then
            DG_VariabiliComuni.ValoreDelCampoDiRicerca = MonthCalendar1.SelectionRange.Start.Date.ToString(FormatoData)
            ' Closing also runs FormClosing, which writes the same value again.
            Me.Close()
        End If
    End Sub

    Private Sub FormCalendario_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DG_RicercaDate = True Then
            ' Closing the window any other way still hands back the current selection start.
            DG_VariabiliComuni.ValoreDelCampoDiRicerca = MonthCalendar1.SelectionRange.Start.Date.ToString(FormatoData)
        End If
    End Sub

End Class
