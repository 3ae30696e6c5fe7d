''' <summary>
''' Start of expoacc.exe: expoacc &lt;PRA|ESP|BIG|TOP&gt; &lt;data file&gt; [&lt;s|i&gt; &lt;config file&gt;].
''' The archives are written in the folder of expoacc.exe.
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim tipo As Globals.exportType
        Dim caricamento As Globals.loadType
        ' The first argument is compared in upper case, so "pra" works too. With no arguments the
        ' test gets "", and tipo stays 0.
        Select Case If(args.Length > 0, args(0).ToUpper(), "")
            Case "PRA" : tipo = Globals.exportType.etyPRA
            Case "ESP" : tipo = Globals.exportType.etyESP
            Case "BIG" : tipo = Globals.exportType.etyBIG
            Case "TOP" : tipo = Globals.exportType.etyTOP
        End Select
        ' The load type is read only when there are exactly four arguments. For any other count,
        ' caricamento stays 0.
        Select Case If(args.Length = 4, args(2).ToLower(), "")
            Case "i" : caricamento = Globals.loadType.ltyI
            Case "s" : caricamento = Globals.loadType.ltyS
        End Select
        ' Only two forms pass: two arguments, or four arguments with "s" or "i" third. For
        ' example, three arguments or "x" as the third one give the usage text and exit code 1.
        If tipo = 0 OrElse Not (args.Length = 2 OrElse (args.Length = 4 AndAlso caricamento <> 0)) Then
            Console.Error.WriteLine("Uso: expoacc <PRA|ESP|BIG|TOP> <file dati> [<s|i> <file configurazione>]")
            Return 1
        End If

        Dim expo As New ExpoAccess(My.Application.Info.DirectoryPath)
        If args.Length = 4 Then
            expo.Export(args(1), tipo, caricamento, args(3))
        Else
            expo.Export(args(1), tipo, True)
        End If
        Return 0
    End Function

End Module
