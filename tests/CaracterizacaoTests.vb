''' <summary>
''' Checks how EscolaPrivada.Caracterizacao builds a school's characterization element from the rows
''' that Dados.Usa writes. The school name is reached through Fk_EscolaMISI, the postal code is
''' assembled from its row, and the tax and bank identifiers must come out in a fixed order.
''' </summary>
Public Class CaracterizacaoTests

    <Fact>
    Public Sub NomeCodigoPostalENibDaEscola()
        Dados.Usa(<Dados>
                      <Escola><Id>1</Id><EscolaPrivada>true</EscolaPrivada><Fk_EscolaMISI>7</Fk_EscolaMISI><Fk_CodigoPostal>3</Fk_CodigoPostal>
                          <Nif>501234567</Nif><Nib>003500000000000000001</Nib><Niss>20012345678</Niss></Escola>
                      <Escola><Id>2</Id><Fk_EscolaMISI>7</Fk_EscolaMISI></Escola>
                      <EscolasPrivadoMISI><Id>7</Id><Designacao>Colégio do Sol</Designacao></EscolasPrivadoMISI>
                      <EscolasMISI><Id>7</Id><Nome>Escola do Sol</Nome></EscolasMISI>
                      <T_Codigos_Postai><Id>3</Id><Codigo>1000</Codigo><CP3>001</CP3><Localidade>Lisboa</Localidade></T_Codigos_Postai>
                  </Dados>)

        Dim Privada As XElement = EscolaPrivada.Caracterizacao(1)
        Dim Nomes As List(Of String) = Privada.Elements().Select(Function(E) E.Name.LocalName).ToList()

        Assert.Equal("Colégio do Sol", Privada.Element("NomeEscola").Value)
        ' The expected text joins Codigo and CP3 with a hyphen, then adds a space and Localidade:
        ' 1000, 001 and Lisboa give 1000-001 Lisboa.
        Assert.Equal("1000-001 Lisboa", Privada.Element("CodigoPostal").Value)
        ' Finds NIF among the child names and takes the next three, so this passes only if NIF,
        ' NIB and NISS sit next to each other in that order, wherever the block falls.
        Assert.Equal({"NIF", "NIB", "NISS"}, Nomes.Skip(Nomes.IndexOf("NIF")).Take(3))
        Assert.Equal("003500000000000000001", Privada.Element("NIB").Value)
        ' School 2 has no EscolaPrivada flag, so its name is expected from EscolasMISI Nome rather
        ' than EscolasPrivadoMISI Designacao, although both rows carry Id 7.
        Assert.Equal("Escola do Sol", EscolaPrivada.Caracterizacao(2).Element("NomeEscola").Value)
    End Sub

End Class
