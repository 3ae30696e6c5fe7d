Public Class DG_FunzioniComuni

    ''' <summary>
    ''' Makes typed text literal inside a Jet LIKE pattern: each wildcard or bracket character
    ''' ([ % _ * ? #) is enclosed in brackets. Quotes are left to the caller.
    ''' </summary>
    Public Shared Function DG_Escape(ByVal testo As String) As String
        Dim ris As New System.Text.StringBuilder()
        For Each c As Char In testo
            If "[%_*?#".IndexOf(c) >= 0 Then
                ris.Append("["c).Append(c).Append("]"c)
            Else
                ris.Append(c)
            End If
        Next
        Return ris.ToString()
    End Function

End Class
