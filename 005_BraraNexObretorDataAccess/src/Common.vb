Public Class Common

    ''' <summary>
    ''' dbq is root + azienda + "\" + tableName. For example, root W:\, azienda 01 and table
    ''' jtopset give dbq=W:\01\jtopset;codepage=1252.
    ''' </summary>
    Friend Shared Function GetConnectionString(ByVal azienda As String, ByVal tableName As String) As String
        Dim ris As String = "Driver={Prologue CRITERIA driver 32bit};uid=<user>;pwd=<password>;dbq="

        ' The name is upper-cased first, so the server match ignores case.
        If My.Computer.Name.ToUpper() = "SERVERNT" Then
            ris += Costanti.OBRETOR_SERVER_DATA
        Else
            ' Se non e' stato impostato il percorso reale della base
            ' dati allora si stanno specificando le query "locali"
            If (BaseDAO.PercorsoDati.Trim() = "") Then
                ris += Costanti.OBRETOR_LOCAL_DRIVE
            Else
                ris += BaseDAO.PercorsoDati.Trim
                ' A configured path may lack the final backslash; both constants already end
                ' with one.
                If Not ris.EndsWith("\") Then ris += "\"
            End If
        End If

        ris += azienda + "\"
        ris += tableName
        ris += ";codepage=1252"

        Return ris
    End Function
End Class
