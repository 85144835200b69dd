Imports CrystalDecisions.CrystalReports.Engine

Namespace Reports

    ''' <summary>
    ''' Report of the XML validation errors: one table whose column Observacoes holds the text,
    ''' a header subreport with the school name (formula NomeEscola) and a footer subreport with
    ''' the model name (formula NomeMod).
    ''' </summary>
    Public Class P064_Relatorio_Erros_Texto
        Inherits ReportDocument

        Public Sub New()
            Dim Cabecalho As New ReportDocument
            Dim Rodape As New ReportDocument

            Database.Tables.Add(New Table)
            Cabecalho.DataDefinition.FormulaFields.Add("NomeEscola", New FormulaFieldDefinition)
            Rodape.DataDefinition.FormulaFields.Add("NomeMod", New FormulaFieldDefinition)
            Subreports.Add(Cabecalho)
            Subreports.Add(Rodape)
        End Sub
    End Class

End Namespace
