' Keeps the application settings as one shared AppSettings instance, exposed through Values. The
' instance holds three period settings and is read from or written to an XML file in the startup
' folder. LoadFromXML replaces that instance with the deserialized one, and SaveXML writes it
' back. Any code that kept the earlier instance from Values does not see a reload.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml

Public Class AppSettings
    Public Structure PeriodoStruct
        Public ElaboraSu As String
        Public Periodo As String
        Public DataInizio As String
        Public NumeroPeriodi As Integer
    End Structure

    Public PeriodoPra As PeriodoStruct
    Public PeriodoEsp As PeriodoStruct
    Public PeriodoBig As PeriodoStruct

    Shared m_Value As New AppSettings

    Public Shared ReadOnly Property Values() As AppSettings
        Get
            Return m_Value
        End Get
    End Property
    ''' <summary>
    ''' Carica o ricarica i valori delle impostazioni dal file XML.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub LoadFromXML()
        Dim filePath As String = Application.StartupPath & "\" & Globals.SETTINGS_FILE_NAME
        ' If the file does not exist, the current instance stays as it is, including defaults on
        ' first start.
        If File.Exists(filePath) Then
            Using fsi As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim xs As New XmlSerializer(GetType(AppSettings))
                m_Value = DirectCast(xs.Deserialize(fsi), AppSettings)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Salva su file XML la configurazione dell'applicazione.
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SaveXML()
        Dim filePath As String = Application.StartupPath & "\" & Globals.SETTINGS_FILE_NAME
        ' FileMode.Create overwrites an existing settings file entirely, so the file always holds
        ' only the current public fields.
        Using fso As New FileStream(filePath, FileMode.Create)
            Dim xs As New XmlSerializer(GetType(AppSettings))
            xs.Serialize(fso, m_Value)
        End Using
    End Sub
End Class
