' Stand-in for Crystal Reports (a report renderer; not rebuilt). ReportDocument keeps what the
' code hands it (the report file, the formula fields, the record selection formula) and
' CrystalReportViewer shows that as text. The .rpt layouts are Crystal's: a loaded report has no
' tables, sections or subreports of its own here.
Imports System.Drawing
Imports System.Windows.Forms

Namespace CrystalDecisions.Shared

    Public Enum ReportObjectKind
        FieldObject
        TextObject
        SubreportObject
    End Enum

    Public Class ConnectionInfo
        Public Property ServerName As String = ""
        Public Property DatabaseName As String = ""
    End Class

    Public Class TableLogOnInfo
        Public ReadOnly Property ConnectionInfo As New ConnectionInfo
    End Class

End Namespace

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class Table
        Public Property Name As String = ""
        Public Property LogOnInfo As CrystalDecisions.Shared.TableLogOnInfo

        Public Sub ApplyLogOnInfo(ByVal info As CrystalDecisions.Shared.TableLogOnInfo)
            LogOnInfo = info
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New List(Of Table)
    End Class

    Public Class ReportObject
        Public Property Kind As CrystalDecisions.Shared.ReportObjectKind
    End Class

    Public Class SubreportObject
        Inherits ReportObject
        Public Property SubreportName As String = ""

        ''' <summary>
        ''' The name is ignored and the report returned is empty, unlike Crystal Reports, which
        ''' opens the named subreport.
        ''' </summary>
        Public Function OpenSubreport(ByVal name As String) As ReportDocument
            Return New ReportDocument()
        End Function
    End Class

    Public Class Section
        Public ReadOnly Property ReportObjects As New List(Of ReportObject)
    End Class

    Public Class ReportDefinition
        Public ReadOnly Property Sections As New List(Of Section)
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String
        Public Property Text As String = ""
    End Class

    ''' <summary>The formula fields by name; a field is there once the code sets it.</summary>
    Public Class FormulaFieldDefinitions
        Inherits List(Of FormulaFieldDefinition)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As FormulaFieldDefinition
            Get
                Dim campo As FormulaFieldDefinition = Find(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
                If campo Is Nothing Then
                    campo = New FormulaFieldDefinition With {.Name = name}
                    Add(campo)
                End If
                Return campo
            End Get
        End Property
    End Class

    Public Class DataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Public Property FileName As String = ""
        Public Property RecordSelectionFormula As String = ""
        Public ReadOnly Property Database As New Database
        Public ReadOnly Property ReportDefinition As New ReportDefinition
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property DataSourceConnections As New List(Of CrystalDecisions.Shared.ConnectionInfo)

        ''' <summary>
        ''' In this stub the path is only stored, and the file is neither read nor checked. Crystal
        ''' Reports loads the report here and fails on a missing file.
        ''' </summary>
        Public Sub Load(ByVal file As String)
            FileName = file
        End Sub

        ''' <summary>What the viewer shows: report file, formula fields and selection formula.</summary>
        Public Overrides Function ToString() As String
            Dim righe As New List(Of String)
            righe.Add("Report: " & FileName)
            For Each f As FormulaFieldDefinition In DataDefinition.FormulaFields
                righe.Add(f.Name & " = " & f.Text)
            Next
            righe.Add("Formula: " & RecordSelectionFormula)
            Return String.Join(Environment.NewLine, righe)
        End Function

        ''' <summary>
        ''' Nothing is released here, unlike Crystal Reports, which frees the loaded report.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits UserControl
        Private ReadOnly _testo As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}
        Private _source As Object

        Public Property ActiveViewIndex As Integer
        Public Property DisplayGroupTree As Boolean
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""

        Public Sub New()
            Controls.Add(_testo)
        End Sub

        Public Property ReportSource As Object
            Get
                Return _source
            End Get
            Set(ByVal value As Object)
                _source = value
                _testo.Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property
    End Class

End Namespace
