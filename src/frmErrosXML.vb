' Shows the validation errors of an export, each message followed by its XML excerpt, and can
' print that text through a report in the preview form. The caller must set ListaErros,
' ListaErrosXML and NomeEscola before ShowDialog, because Load and printing read them.
Option Explicit On

Imports System.Text

Public Class frmErrosXML

    ''' <summary>
    ''' Created along with this form and reused for every print.
    ''' </summary>
    Dim frmImp As New frmImpressao
    Public ListaErros, ListaErrosXML As List(Of String)
    Public NomeEscola As String

    Private Sub cmdFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFechar.Click
        Me.Close()
    End Sub

    Private Sub frmErrosXML_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Texto As New StringBuilder
        Dim TMP As String

        Me.Cursor = Cursors.WaitCursor

        ' ListaErrosXML is read at the same index i, so it needs at least as many items as
        ' ListaErros.
        For i As Integer = 0 To ListaErros.Count - 1
            Texto.Append(" » " & ListaErros.Item(i) & vbCrLf & ListaErrosXML.Item(i) & vbCrLf & vbCrLf)
        Next

        txtErros.Text = Texto.ToString

        TMP = "Existem " & ListaErros.Count & " erros de validação do Ficheiro XML"

        LBTotal.Text = TMP

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImp.Click
        Dim dtTMP As New DataTable
        Dim Relatorio As New Reports.P064_Relatorio_Erros_Texto

        Me.Cursor = Cursors.WaitCursor
        ' The whole error text goes into a single row of a one-column table that feeds the report.
        dtTMP.Columns.Add("Observacoes", GetType(String))

        dtTMP.Rows.Add(txtErros.Text)
        dtTMP.AcceptChanges()

        Relatorio.Database.Tables(0).SetDataSource(dtTMP)
        ' The single quotes make the name a string literal in the formula; a quote inside it is doubled.
        Relatorio.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & Replace(NomeEscola, "'", "''") & "'"
        Relatorio.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P064'"

        frmImp.CRPV.ReportSource = Relatorio
        frmImp.ShowDialog()
        Relatorio.Dispose()

        Me.Cursor = Cursors.Default
    End Sub
End Class
