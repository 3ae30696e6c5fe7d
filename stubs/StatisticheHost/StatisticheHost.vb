' Stand-in host for Statistiche.exe: Mono has no OLE DB, so before the program starts this host
' registers the Jet OLE DB stand-in (compiled into 002) for the invariant name System.Data.OleDb,
' then runs the unchanged Statistiche.exe of its own folder, in-process, with its own arguments.
Module StatisticheHost

    Function Main(ByVal args() As String) As Integer
        Dim cartella As String = AppDomain.CurrentDomain.BaseDirectory
        Reflection.Assembly.LoadFrom(IO.Path.Combine(cartella, "BraranexObretorStatistiche.dll")) _
            .GetType("System.Data.OleDb.OleDbFactory").GetMethod("Registra").Invoke(Nothing, Nothing)
        Return AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(cartella, "Statistiche.exe"), args)
    End Function

End Module
