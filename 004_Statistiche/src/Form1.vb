' Chooses how to open frmStatistiche from the space-separated command-line arguments: three, two
' or one argument each build it with different constructor arguments, make this form its owner and
' then close this form. Any other input shows a default instance, maximized, as a modal dialog.
Imports Braranex.Obretor.Statistiche
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim species As String = ""
        Dim owner As String
        Dim frmStat As frmStatistiche
        Dim databaseName, Param As String
        Dim userName As String = ""
        Param = Command()
        Dim P() As String
        If Param <> "" Then
            ' Consecutive spaces produce empty parts, so "a  b" counts as three arguments.
            P = Split(Param, " ")
            If P.Length = 3 Then
                owner = P(0).ToUpper
                userName = P(1)
                databaseName = P(2)
                ' For "rossi mario dati" the owner becomes ROSSI, and the form is built only if
                ' dati.mdb is in the startup folder; this form closes either way.
                If System.IO.File.Exists(Application.StartupPath + "\" + databaseName + ".mdb") Then
                    frmStat = New frmStatistiche(owner, userName, False, databaseName)
                    frmStat.Owner = Me
                End If
                Close()
                Exit Sub
            End If
            If P.Length = 2 Then
                owner = P(0).ToUpper
                userName = P(1)
                frmStat = New frmStatistiche(owner, userName, True, "")
                frmStat.Owner = Me
                Close()
                Exit Sub
            End If
            If P.Length = 1 Then
                species = P(0)
                frmStat = New frmStatistiche(species, True)
                frmStat.Owner = Me
                Close()
                Exit Sub
            End If
        End If
        frmStat = New frmStatistiche("", "", False, "")
        frmStat.Owner = Me
        frmStat.WindowState = FormWindowState.Maximized
        frmStat.ShowDialog(Me)
        Me.Hide()
    End Sub
End Class
