''' <summary>
''' Holds one shared cache of DatabaseManager objects for all derived DAOs, so repeated lookups for
''' the same company and table reuse one object. GetConnection builds an ODBC manager on first use
''' and InsertConnection stores it; callers open it themselves. CloseAllConnections empties the
''' cache, and the next GetConnection then builds fresh managers.
''' </summary>
Public Class BaseDAO
    Protected Shared connTable As New Hashtable
    Private Shared _percorsoDati As String = ""

    Public Shared Property PercorsoDati() As String
        Get
            Return _percorsoDati
        End Get
        Set(ByVal Value As String)
            _percorsoDati = Value
        End Set
    End Property

    Protected Shared Sub InsertConnection(ByVal dbConn As DatabaseManager, ByVal tableName As String)
        ' When the key is already present, the manager already stored is kept and the new one is
        ' not cached.
        If Not connTable.ContainsKey(tableName) Then
            connTable.Add(tableName, dbConn)
        End If
    End Sub
    ''' <summary>
    ''' Returns the cached connection for the company's table if there is one; otherwise builds one
    ''' from the company's connection string and caches it under company and table.
    ''' </summary>
    Protected Shared Function GetConnection(ByVal tableName As String, ByVal azienda As String) As DatabaseManager
        Dim dbConn As DatabaseManager = Nothing
        ' Company "A" and table "T" give the key "A\T", so each company gets its own manager per
        ' table.
        Dim chiave As String = azienda & "\" & tableName
        If Not connTable.ContainsKey(chiave) Then
            dbConn = New DatabaseManager(Common.GetConnectionString(azienda, tableName), DBProviderEnum.Odbc)
            InsertConnection(dbConn, chiave)
        Else
            dbConn = DirectCast(connTable(chiave), DatabaseManager)
        End If
        Return dbConn
    End Function
    Protected Shared Function IsConnectionCreated(ByVal tableName As String) As Boolean
        ' The key must be in the same company\table form that GetConnection stores.
        If Not connTable.ContainsKey(tableName) Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Shared Sub CloseAllConnections()
        Dim dbConn As DatabaseManager

        Dim appo As String()
        ' Keys are copied to an array first because removing entries while enumerating the
        ' Hashtable's Keys would throw. An empty cache gives an empty array, so nothing is closed.
        ReDim appo(connTable.Keys.Count - 1)
        connTable.Keys.CopyTo(appo, 0)
        For Each key As String In appo
            dbConn = DirectCast(connTable(key), DatabaseManager)
            connTable.Remove(key)
            If Not dbConn Is Nothing Then
                dbConn.Close()
                dbConn.Dispose()
            End If
        Next
    End Sub
End Class
