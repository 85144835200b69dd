' STAND-IN for the commercial report viewer and engine, which can't be had here. It holds only the
' members that the library calls. The engine keeps a report's tables, subreports and formula
' texts; the viewer shows the report it is given as plain text: the formulas of the report and of
' its subreports, then the rows of its tables. It renders, prints and exports nothing.

Imports System.Text

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits System.ComponentModel.Component

        Public ReadOnly Database As New Database
        Public ReadOnly Subreports As New List(Of ReportDocument)
        Public ReadOnly DataDefinition As New DataDefinition
    End Class

    Public Class Database
        Public ReadOnly Tables As New List(Of Table)
    End Class

    Public Class Table
        Public Dados As DataTable

        Public Sub SetDataSource(ByVal Fonte As DataTable)
            Dados = Fonte
        End Sub
    End Class

    Public Class DataDefinition
        ''' <summary>Keyed by formula name; a name the report does not define throws.</summary>
        Public ReadOnly FormulaFields As New Dictionary(Of String, FormulaFieldDefinition)
    End Class

    Public Class FormulaFieldDefinition
        Public Text As String = ""
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None
    End Enum

    Public Class CrystalReportViewer
        Inherits TextBox

        Private Relatorio As Object
        Public ActiveViewIndex As Integer
        Public SelectionFormula As String
        Public ViewTimeSelectionFormula As String
        Public ShowGroupTreeButton As Boolean
        Public ShowParameterPanelButton As Boolean
        Public ToolPanelView As ToolPanelViewType

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Both
        End Sub

        Public Property ReportSource As Object
            Get
                Return Relatorio
            End Get
            Set(ByVal value As Object)
                Relatorio = value
                Dim Texto As New StringBuilder
                Escreve(CType(value, CrystalReports.Engine.ReportDocument), Texto)
                Text = Texto.ToString
            End Set
        End Property

        Private Shared Sub Escreve(ByVal Rel As CrystalReports.Engine.ReportDocument, ByVal Texto As StringBuilder)
            For Each Formula In Rel.DataDefinition.FormulaFields
                Texto.Append(Formula.Key & " = " & Formula.Value.Text & vbCrLf)
            Next
            For Each Sub1 In Rel.Subreports
                Escreve(Sub1, Texto)
            Next
            For Each Tabela In Rel.Database.Tables
                If Tabela.Dados Is Nothing Then Continue For
                For Each Linha As DataRow In Tabela.Dados.Rows
                    Texto.Append(String.Join(" | ", Linha.ItemArray) & vbCrLf)
                Next
            Next
        End Sub
    End Class

End Namespace
