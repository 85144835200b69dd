''' <summary>
''' Checks the association contract in two ways. The full export of the sample database is unpacked
''' and its ContratoAssociacao element is read. EscolaPrivada.ContratoAssociacao is also called
''' directly, to see how the canteen value follows from a year's indicator flags.
''' </summary>
Public Class ContratoTests

    <Fact>
    Public Sub ExportaOContratoDeAssociacao()
        Dados.Usa(Dados.Exemplo())

        ' Key 2 of the export result holds the written zip's path, as GerarTests also asserts, and
        ' its first entry is opened with LeZip.
        Dim Contrato As XElement = LeZip(Dados.Exporta(PastaNova(), True, True)(2)(0)).Element("ContratoAssociacao")
        ' Returns each matching element's Designacao, or an empty string where it has none, so the
        ' first CRecEdu expected below is an entry without a designation.
        Dim Designacoes = Function(Nome As String) Contrato.Descendants(Nome).Select(Function(E) If(E.Element("Designacao")?.Value, ""))

        Assert.Equal({"", "Centro de Recursos Multimédia"}, Designacoes("CRecEdu"))
        Assert.Equal({"Avaliação pedagógica"}, Designacoes("AFormPD"))
        Assert.Equal({"Primeiros socorros"}, Designacoes("AFormPND"))
        Assert.Equal({"Clube de Ciência"}, Designacoes("ACompCurr"))
        Assert.Equal("<Cantina PrecoRefeicao=""3.50"" NumRefeicoes=""120"" NumRefeicoesEscalaoA=""40"" NumRefeicoesEscalaoB=""25"">2</Cantina>", Contrato.Element("Cantina").ToString())
        Assert.Equal({"1", "2", "1"}, Contrato.Element("TurmasAbrangidas").Elements().Select(Function(E) E.Value))
    End Sub

    <Fact>
    Public Sub CantinaPelaOrdemDosIndicadores()
        Dados.Usa(<Dados>
                      <DTOMapaApuramentoMISI><Fk_Escola>1</Fk_Escola><AnoEconomico>2024</AnoEconomico>
                          <NaoTem_Cantina>true</NaoTem_Cantina><Cantina_Propria>true</Cantina_Propria><Cantina_Concessionada>true</Cantina_Concessionada></DTOMapaApuramentoMISI>
                      <DTOMapaApuramentoMISI><Fk_Escola>1</Fk_Escola><AnoEconomico>2025</AnoEconomico>
                          <Cantina_Propria>true</Cantina_Propria><Cantina_Concessionada>true</Cantina_Concessionada></DTOMapaApuramentoMISI>
                  </Dados>)
        ' Only the economic year varies here; the other arguments stay fixed at 2025 and the
        ' 2025/2026 school dates.
        Dim Cantina = Function(AnoEconomico As Integer) EscolaPrivada.ContratoAssociacao(1, AnoEconomico, 2025, #9/1/2025#, #8/31/2026#).Element("Cantina")

        ' 2024 has all three flags set and gives 0, while 2025 lacks NaoTem_Cantina and gives 1,
        ' so NaoTem_Cantina is checked before Cantina_Propria. With no row for 2026, the Cantina
        ' element is left out.
        Assert.Equal("<Cantina>0</Cantina>", Cantina(2024).ToString())
        Assert.Equal("<Cantina>1</Cantina>", Cantina(2025).ToString())
        Assert.Null(Cantina(2026))
    End Sub

End Class
