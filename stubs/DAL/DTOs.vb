' STAND-IN data objects of the data layer (see BaseDados.vb): the fields that the library reads,
' filled from the columns of the same name.

Namespace InovarProfissionalDAL.DALDTOs

    Public Class DTODadosAlunoMISI
        Public PK_Aluno, PK_Matricula, PK_Turma, Codigo_EE As Integer
        Public Nome_Aluno, Tipo_Identificacao, Numero_Identificacao, Data_Nascimento, Nacionalidade_Aluno, Naturalidade_Aluno, Sexo_Aluno As String
        Public Morada_Aluno, Codigo_Postal, Telefone_Aluno, Email_Aluno As String
        Public Tem_Pai, Tem_Mae As Boolean
        Public Naturalidade_Pai, Nacionalidade_Pai, Formacao_Pai, Profissao_Pai, Emprego_Pai As String
        Public Naturalidade_Mae, Nacionalidade_Mae, Formacao_Mae, Profissao_Mae, Emprego_Mae As String
        Public Naturalidade_EE, Nacionalidade_EE, Formacao_EE, Profissao_EE, Emprego_EE As String
    End Class

    Public Class DTODisciplinasTurmasAlunoMISI
        Public Turma_ID, Contrato_ME As Integer
        Public Lista_Disciplinas As List(Of DTODisciplinasTurma)
    End Class

    Public Class DTODisciplinasTurma
        Public NomeExtenso As String
    End Class

    Public Class DTOCaracterizacaoEscolaMISI
        Public Cod_TipoEntidade, Lotacao_Turmas As Integer
        Public Designacao_Entidade, Data_Provisoria, Nome_Alvara, Data_Alvara, Autorizacao_Def, Data_Autorizacao As String
        Public Elementos_Entidade As List(Of DTOElementosEntidadeEscolaMISI)
        Public Tipos_Autonomia As List(Of DTOEscolaAutonomiaMISI)
        Public Tipos_Pararelismo As List(Of DTOEscolaParalelismoMISI)
        Public Tipos_Contratos As List(Of String)
    End Class

    Public Class DTOElementosEntidadeEscolaMISI
        Public Nome_Elemento As String
    End Class

    Public Class DTOEscolaAutonomiaMISI
        Public Autonomia_Pedagogica, Nivel_Ensino, Data_Autonomia As String
    End Class

    Public Class DTOEscolaParalelismoMISI
        Public Paralelismo_Pedagogico, Nivel_Ensino, Data_Paralelismo As String
    End Class

    Public Class DTOCentroRecursoEducativo
        Public Tipo_Recurso, Capacidade_Acolhimento, Media_Utentes As Integer
        Public Designacao_Recurso, Area_Recurso, Funcionamento_Recurso As String
    End Class

    Public Class DTOAccaoFormacaoMISI
        Public Designacao_Accao, Entidade_Accao, Objectivos_Accao, Duracao_Accao As String
    End Class

    Public Class DTOActividadeCurricularMISI
        Public Designacao_Actividade, Objectivos_Actividade As String
    End Class

    Public Class DTOMapaApuramentoMISI
        Public NaoTem_Cantina, Cantina_Propria, Cantina_Concessionada As Boolean
        Public Preco_Refeicao As String
        Public Numero_Alunos, TotalRefeicoes_EscA, TotalRefeicoes_EscB As Integer
    End Class

    Public Class DTOTotalTurmasMISI
        Public Ensino_Basico, Ensino_Secundario, Ensino_Recorrente As Integer
    End Class

End Namespace
