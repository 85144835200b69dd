Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms

''' <summary>The error dialog and its print, under Xvfb. Each dialog the test opens, it closes.</summary>
Public Class ErrosXMLTests

    <Fact>
    Public Sub MostraEImprimeOsErros()
        ' Each message is paired with the XML excerpt at the same index of ListaErrosXML, as the
        ' expected text below shows.
        Dim Erros As New frmErrosXML With {.ListaErros = New List(Of String) From {"Erro um", "Erro dois"},
                                           .ListaErrosXML = New List(Of String) From {"<a>1</a>", "## <b>x</b> ##"}, .NomeEscola = "Colégio do Exemplo"}
        Dim Relatorio As ReportDocument = Nothing
        Dim Visto As String = Nothing
        ' The test relies on PerformClick not returning while the print form is open. This timer,
        ' ticking on the same message loop, finds frmImpressao, records its report and viewer
        ' text, and then closes the form.
        Dim Relogio As New Timer With {.Interval = 50}
        AddHandler Relogio.Tick, Sub()
                                     Dim Impressao As frmImpressao = Application.OpenForms.OfType(Of frmImpressao)().FirstOrDefault()
                                     If Impressao Is Nothing Then Return
                                     ' Stopped first, so a later tick cannot record twice or close
                                     ' another form.
                                     Relogio.Stop()
                                     Dim Visor As CrystalReportViewer = Impressao.Controls("CRPV")
                                     Relatorio = Visor.ReportSource
                                     Visto = Visor.Text
                                     Impressao.Close()
                                 End Sub
        Erros.Show()
        ' Read right after Show and before printing, so the report row can be compared with the
        ' dialog's own text.
        Dim Texto As String = Erros.Controls("txtErros").Text
        Dim Total As String = Erros.Controls("LBTotal").Text

        Relogio.Start()
        CType(Erros.Controls("cmdImp"), Button).PerformClick()
        Erros.Close()

        ' Each entry is " » " plus the message, a line break, the excerpt, and then a blank line.
        Assert.Equal(" » Erro um" & vbCrLf & "<a>1</a>" & vbCrLf & vbCrLf & " » Erro dois" & vbCrLf & "## <b>x</b> ##" & vbCrLf & vbCrLf, Texto)
        Assert.Equal("Existem 2 erros de validação do Ficheiro XML", Total)
        ' The report's first table carries the whole dialog text as a single row's Observacoes.
        ' The subreports receive the school name and the form label as quoted formula text.
        Assert.Equal(Texto, Relatorio.Database.Tables(0).Dados.Rows.Cast(Of DataRow)().Single()("Observacoes"))
        Assert.Equal("'Colégio do Exemplo'", Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text)
        Assert.Equal("'Mod. P064'", Relatorio.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text)
        ' The viewer's Text lists the formula values first and then the errors.
        Assert.StartsWith("NomeEscola = 'Colégio do Exemplo'" & vbCrLf & "NomeMod = 'Mod. P064'" & vbCrLf & " » Erro um" & vbCrLf, Visto)
    End Sub

End Class
