''' <summary>
''' Checks the student XML that Aluno builds: an enrolment's current situation at different moments,
''' the parents and guardian under Filiacao, and which phone and e-mail the contact keeps. The first
''' two tests hand Dados.Usa the rows they need, then compare the elements returned. The third test
''' needs no data.
''' </summary>
Public Class AlunoTests

    <Fact>
    Public Sub SituacaoActualSegueOCodigoDaMatricula()
        Dados.Usa(<Dados>
                      <Turma><Id>10</Id><Fk_Curso>1</Fk_Curso></Turma>
                      <Matricula><Id>1</Id><CodMISI_ConclusaoCurso>4</CodMISI_ConclusaoCurso></Matricula>
                      <Habilitacao><Fk_Matricula>1</Fk_Matricula><DataCartaCurso>2026-07-15</DataCartaCurso></Habilitacao>
                      <SituacaoMatricula><Fk_Matricula>1</Fk_Matricula><Codigo>1</Codigo><Data>2025-09-01</Data></SituacaoMatricula>
                      <SituacaoMatricula><Fk_Matricula>2</Fk_Matricula><Codigo>6</Codigo><Data>2025-10-01</Data></SituacaoMatricula>
                      <SituacaoMatricula><Fk_Matricula>3</Fk_Matricula><Codigo>8</Codigo><Data>2026-01-12</Data>
                          <TransferidoPara>Escola da Ponte</TransferidoPara><Destino>1</Destino></SituacaoMatricula>
                  </Dados>)
        ' Fixes class 10, whose course is 1, along with the year, the dates and the cut-off
        ' 2026-08-31. Only the enrolment Id and Momento vary between calls.
        Dim Situacao = Function(IDMatricula As Integer, Momento As Integer) Aluno.Matricula(IDMatricula, 10, 1000, 2025, Momento, #9/1/2025#, #8/31/2026#, "2026-08-31")

        Assert.Equal("<SituacaoActual DataAnotacao=""2025-09-01"">1</SituacaoActual>", Situacao(1, 1).Element("SituacaoActual").ToString())
        ' At Momento 3, enrolment 1 is expected to give its course-end code 4, dated by the
        ' certificate's 2026-07-15, rather than its latest situation, code 1.
        Assert.Equal("<SituacaoActual DataAnotacao=""2026-07-15"">4</SituacaoActual>", Situacao(1, 3).Element("SituacaoActual").ToString())
        ' Enrolment 2's situation row carries a date, yet the expected element has no
        ' DataAnotacao.
        Assert.Equal("<SituacaoActual>6</SituacaoActual>", Situacao(2, 1).Element("SituacaoActual").ToString())
        Dim Transferencia As XElement = Situacao(3, 1)
        Assert.Equal("<SituacaoActual DataAnotacao=""2026-01-12"">8</SituacaoActual>", Transferencia.Element("SituacaoActual").ToString())
        ' The transfer's school name becomes the element text, and its Destino column becomes the
        ' attribute.
        Assert.Equal("<TransferidoPara Destino=""1"">Escola da Ponte</TransferidoPara>", Transferencia.Element("TransferidoPara").ToString())
    End Sub

    <Fact>
    Public Sub FiliacaoComPaiMaeEEncarregado()
        Dados.Usa(Dados.Exemplo())

        Dim Filiacoes = Aluno.DadosAlunos(1, 2025, 1, #9/1/2025#, #8/31/2026#, "2026-06-30").Select(Function(A) A.Element("Filiacao")).ToList()
        ' Joins the child names in document order, so each assert checks both which elements exist
        ' and their order.
        Dim Filhos = Function(F As XElement) String.Join(",", F.Elements().Select(Function(E) E.Name.LocalName))

        Assert.Equal("Pai,Mae,EncarregadoEducacao", Filhos(Filiacoes(0)))
        Assert.Equal("Parentesco", Filhos(Filiacoes(0).Element("EncarregadoEducacao")))
        Assert.Equal("Mae,EncarregadoEducacao", Filhos(Filiacoes(1)))
        Assert.Equal("2", Filiacoes(1).Element("EncarregadoEducacao").Element("Parentesco").Value)
        Assert.Equal("Pai,EncarregadoEducacao", Filhos(Filiacoes(2)))
        Assert.Equal("5", Filiacoes(2).Element("EncarregadoEducacao").Element("Parentesco").Value)
        Assert.Equal("9111", Filiacoes(2).Element("EncarregadoEducacao").Element("DadosEE").Element("Profissao").Value)
    End Sub

    <Fact>
    Public Sub ContactoSoEscreveTelefoneDeNoveDigitos()
        Dim Contacto = Function(Telefone As String, Email As String) Aluno.Contacto("Rua do Sol, 3", "1000-100 Lisboa", Telefone, Email)

        ' Spaces around nine digits are trimmed. The cases below are inner spaces, eight digits
        ' and a letter, and each drops the Telefone element.
        Assert.Equal("912345678", Contacto(" 912345678 ", "ana@exemplo.pt").Element("Telefone").Value)
        Assert.Null(Contacto("912 345 678", "ana@exemplo.pt").Element("Telefone"))
        Assert.Null(Contacto("91234567", "ana@exemplo.pt").Element("Telefone"))
        Assert.Null(Contacto("91234567X", " ").Element("Telefone"))
        ' An e-mail that is only a space is left out.
        Assert.Null(Contacto("912345678", " ").Element("Email"))
    End Sub

End Class
