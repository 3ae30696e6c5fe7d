' Looks up a record in a company's jcoiana table by its anakey value, through the connection that
' BaseDAO caches for that company and table. It returns either the ananom column alone or ananom,
' anacit and anaprv joined together. Both functions return an empty string when the query returns
' nothing.
Imports System.Data

Public Class AnagraficheDAO
    Inherits BaseDAO

#Region "Anagrafiche"
    Public Shared Function Anagrafica_GetName(ByVal azienda As String, ByVal key As String) As String
        Dim dbConn As DatabaseManager
        Dim ris As Integer = 0
        Dim ragSoc As Object = Nothing

        dbConn = GetConnection(Costanti.TABLE_JCOIANA, azienda)
        dbConn.Open()

        ' Single quotes in the key are doubled so the key stays inside the SQL string literal; a
        ' found value has its surrounding spaces trimmed.
        ris = dbConn.ExecQueryValue("SELECT ananom FROM jcoiana WHERE anakey ='" & Replace(key, "'", "''") & "'", ragSoc)
        If ris > 0 AndAlso Not ragSoc Is Nothing Then
            Return ragSoc.ToString().Trim()
        Else
            Return ""
        End If

    End Function
    Public Shared Function Anagrafica_GetDescription(ByVal azienda As String, ByVal key As String) As String
        Dim dbConn As DatabaseManager
        Dim ris As Integer = 0
        Dim dt As DataTable = Nothing

        dbConn = GetConnection(Costanti.TABLE_JCOIANA, azienda)
        dbConn.Open()

        ris = dbConn.ExecQueryTable("SELECT ananom, anacit, anaprv FROM jcoiana WHERE anakey ='" & Replace(key, "'", "''") & "'", dt)
        If ris > 0 AndAlso Not dt Is Nothing AndAlso dt.Rows.Count <> 0 Then
            ' Only the first row is used, with each column trimmed; values "X", "Y" and "Z" give
            ' "X - Y - Z".
            Return dt.Rows(0)("ananom").ToString().Trim() & " - " & dt.Rows(0)("anacit").ToString().Trim() & " - " & dt.Rows(0)("anaprv").ToString().Trim()
        Else
            Return ""
        End If

    End Function
#End Region

End Class
