Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Messaggi
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        '*<summary>
        '*  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '*</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Braranex.Obretor.Export.Messaggi", GetType(Messaggi).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '*<summary>
        '*  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '*  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '*</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '*<summary>
        '*  Cerca una stringa localizzata simile a DBCOMPACTERROR_P1 Errore nella fase di compattaggio del database. .
        '*</summary>
        Friend Shared ReadOnly Property msgDBCompactError_P1() As String
            Get
                Return ResourceManager.GetString("msgDBCompactError_P1", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
