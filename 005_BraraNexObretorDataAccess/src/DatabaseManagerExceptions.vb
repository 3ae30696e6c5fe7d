''' <summary>
''' Exception types that DatabaseManager throws when the provider factory is missing or cannot be
''' created, opening or closing fails, a command runs on a connection that is not open, or a query
''' or stored procedure fails. Where DatabaseManager catches an error, it puts that error's ToString
''' text into the message instead of setting InnerException. DatabaseAccessException has only the
''' default constructor.
''' </summary>
Public Class FactoryNotCreatedException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class DatabaseOpenException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class DatabaseAccessException
    Inherits Exception

End Class

Public Class DatabaseCloseException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class DatabaseExecQueryException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    ''' <summary>
    ''' The message is the query text, a blank line, then "Inner Exception: " and the caught error's
    ''' text.
    ''' </summary>
    Public Sub New(ByVal query As String, ByVal message As String)
        MyBase.New(query + vbCrLf + vbCrLf + "Inner Exception: " + message)
    End Sub

End Class

Public Class DatabaseExecStoredException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    ''' <summary>
    ''' Same layout as the query variant, with the procedure name first.
    ''' </summary>
    Public Sub New(ByVal storedName As String, ByVal message As String)
        MyBase.New(storedName + vbCrLf + vbCrLf + "Inner Exception: " + message)
    End Sub

End Class
