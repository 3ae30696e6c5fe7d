''' <summary>
''' Table names and the two base folders that Common.GetConnectionString puts into the dbq path: the
''' server folder when the machine is SERVERNT, and the W: drive when BaseDAO.PercorsoDati is blank.
''' Both folders end in a backslash because the company folder is appended directly after them.
''' </summary>
Public Class Costanti
    Friend Const TABLE_JCOIANA As String = "jcoiana"
    Friend Const TABLE_JMASPOS As String = "JMASPOS"
    Friend Const TABLE_MASUTE As String = "MASUTE"
    Friend Const TABLE_JTOPSET As String = "jtopset"
    Friend Const TABLE_JTOPSER As String = "jtopser"
    Friend Const TABLE_JTOPDIS As String = "jtopdis"
    Friend Const TABLE_JAVESTA As String = "javesta"
    Friend Const TABLE_JAVECSO As String = "javecso"
    Friend Const TABLE_JAVECDE As String = "javecde"
    Friend Const TABLE_JAVERDV As String = "javerdv"
    Friend Const TABLE_JTOPPET As String = "jtoppet"
    Friend Const TABLE_JTOPCAT As String = "jtopcat"
    Friend Const TABLE_JTOPCAR As String = "jtopcar"
    Friend Const TABLE_JTOPPAT As String = "jtoppat"
    Friend Const TABLE_JTOPPAR As String = "jtoppar"

    Friend Const OBRETOR_LOCAL_DRIVE As String = "W:\"

    Friend Const OBRETOR_SERVER_DATA As String = "E:\OBRETOR\DATI06A\"

End Class
