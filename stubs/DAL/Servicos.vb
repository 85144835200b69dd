' STAND-IN queries of the data layer (see BaseDados.vb). Each filters its table by all of its
' parameters and counts what it counts; dates in the file are written yyyy-MM-dd.

Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Public Class MISIService

        ''' <summary>The students enrolled in the school's classes of that year up to the cut-off date.</summary>
        Public Function DaListaAlunosParaExportacaoMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal DataMaxima As String) As List(Of DTODadosAlunoMISI)
            Return Carrega(Of DTODadosAlunoMISI)(Linhas("DTODadosAlunoMISI").Where(
                Function(L)
                    Dim Turma As DataRow = Linha("Turma", Texto(L, "PK_Turma"))
                    Return Texto(Turma, "Fk_Escola") = CStr(IDEscola) AndAlso Texto(Turma, "AnoLectivo") = CStr(AnoLectivo) AndAlso
                           Data(Texto(Linha("Matricula", Texto(L, "PK_Matricula")), "Data_Matricula")) <= Data(DataMaxima)
                End Function))
        End Function

        ''' <summary>The student's enrolments in the course of that class.</summary>
        Public Function DaNumeroMatriculasAlunos(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As Integer
            Dim Curso As String = Texto(Linha("Turma", IDTurma), "Fk_Curso")
            Return Linhas("Matricula", "Fk_Aluno", IDAluno).Count(Function(M) Texto(Linha("Turma", Texto(M, "Fk_Turma")), "Fk_Curso") = Curso)
        End Function

        ''' <summary>
        ''' "code#date#destination text#destination" of the enrolment's latest situation dated no
        ''' later than the cut-off, or "0#" when there is none. The file keeps MISI codes only, so
        ''' CodigoMISI changes nothing.
        ''' </summary>
        Public Function DaValoresSituacaoMatriculaAluno(ByVal IDMatricula As Integer, ByVal DataMaxima As String, ByVal CodigoMISI As Boolean) As String
            Dim Ultima As DataRow = Linhas("SituacaoMatricula", "Fk_Matricula", IDMatricula).Where(Function(S) Data(Texto(S, "Data")) <= Data(DataMaxima)).OrderBy(Function(S) Data(Texto(S, "Data"))).LastOrDefault()
            If Ultima Is Nothing Then Return "0#"
            Return Texto(Ultima, "Codigo") & "#" & Texto(Ultima, "Data") & "#" & Texto(Ultima, "TransferidoPara") & "#" & Texto(Ultima, "Destino")
        End Function

        ''' <summary>The MISI situation code recorded for the enrolment when it ends the course.</summary>
        Public Function DaCodMISISituacaoMatriculaConcluiuCurso(ByVal IDMatricula As Integer) As Integer
            Return Inteiro(Texto(Linha("Matricula", IDMatricula), "CodMISI_ConclusaoCurso"))
        End Function

        Public Function DaIDCursoPelaTurma(ByVal IDTurma As Integer) As Integer
            Return Inteiro(Texto(Linha("Turma", IDTurma), "Fk_Curso"))
        End Function

        ''' <summary>The student's classes of that year, each with its subjects.</summary>
        Public Function DaTurmasDisciplinasAluno(ByVal IDAluno As Integer, ByVal AnoLectivo As Integer) As List(Of DTODisciplinasTurmasAlunoMISI)
            Dim Lista As New List(Of DTODisciplinasTurmasAlunoMISI)
            For Each M As DataRow In Linhas("Matricula", "Fk_Aluno", IDAluno)
                Dim Turma As DataRow = Linha("Turma", Texto(M, "Fk_Turma"))
                If Texto(Turma, "AnoLectivo") <> CStr(AnoLectivo) Then Continue For
                Lista.Add(New DTODisciplinasTurmasAlunoMISI With {.Turma_ID = Inteiro(Texto(Turma, "Id")), .Contrato_ME = Inteiro(Texto(M, "Fk_ContratoME")),
                          .Lista_Disciplinas = Carrega(Of DTODisciplinasTurma)(Linhas("DTODisciplinasTurma", "Fk_Turma", Texto(Turma, "Id")))})
            Next
            Return Lista
        End Function

        Public Function DaListaRecursosEducativos(ByVal IDEscola As Integer) As List(Of DTOCentroRecursoEducativo)
            Return Carrega(Of DTOCentroRecursoEducativo)(Linhas("DTOCentroRecursoEducativo", "Fk_Escola", IDEscola))
        End Function

        ''' <summary>The school's training actions of that kind ("D" or "ND") dated inside the range.</summary>
        Public Function DaListaAccoesFormacao(ByVal IDEscola As Integer, ByVal Tipo As String, ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of DTOAccaoFormacaoMISI)
            Return Carrega(Of DTOAccaoFormacaoMISI)(Linhas("DTOAccaoFormacaoMISI", "Fk_Escola", IDEscola).Where(
                Function(L) Texto(L, "Tipo") = Tipo AndAlso Data(Texto(L, "Data_Accao")) >= DataInicio AndAlso Data(Texto(L, "Data_Accao")) <= DataFim))
        End Function

        Public Function DaListaActividadesCurriculares(ByVal IDEscola As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of DTOActividadeCurricularMISI)
            Return Carrega(Of DTOActividadeCurricularMISI)(Linhas("DTOActividadeCurricularMISI", "Fk_Escola", IDEscola).Where(
                Function(L) Data(Texto(L, "Data_Actividade")) >= DataInicio AndAlso Data(Texto(L, "Data_Actividade")) <= DataFim))
        End Function

        ''' <summary>The school's canteen record of that economic year; UtilizadorLOG only names who asks.</summary>
        Public Function DaDadosMapaApuramento(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal UtilizadorLOG As String) As DTOMapaApuramentoMISI
            Dim Mapa As New DTOMapaApuramentoMISI
            Preenche(Mapa, Linhas("DTOMapaApuramentoMISI", "Fk_Escola", IDEscola).FirstOrDefault(Function(L) Texto(L, "AnoEconomico") = CStr(AnoEconomico)))
            Return Mapa
        End Function

        ''' <summary>The school's classes of that year counted by their level (Nivel).</summary>
        Public Function DaTotalTurmasMISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As DTOTotalTurmasMISI
            Dim Turmas = Linhas("Turma", "Fk_Escola", IDEscola).Where(Function(T) Texto(T, "AnoLectivo") = CStr(AnoLectivo))
            Return New DTOTotalTurmasMISI With {.Ensino_Basico = Turmas.Count(Function(T) Texto(T, "Nivel") = "Basico"),
                                                .Ensino_Secundario = Turmas.Count(Function(T) Texto(T, "Nivel") = "Secundario"),
                                                .Ensino_Recorrente = Turmas.Count(Function(T) Texto(T, "Nivel") = "Recorrente")}
        End Function

    End Class

    Public Class EscolaService

        ''' <summary>The school's characterisation with its entity members, autonomies, parallelisms and contracts.</summary>
        Public Function DaDadosCaracterizacaoEscola(ByVal IDEscola As Integer) As DTOCaracterizacaoEscolaMISI
            Dim Dados As New DTOCaracterizacaoEscolaMISI
            Preenche(Dados, Linhas("DTOCaracterizacaoEscolaMISI", "Fk_Escola", IDEscola).FirstOrDefault())
            Dados.Elementos_Entidade = Carrega(Of DTOElementosEntidadeEscolaMISI)(Linhas("DTOElementosEntidadeEscolaMISI", "Fk_Escola", IDEscola))
            Dados.Tipos_Autonomia = Carrega(Of DTOEscolaAutonomiaMISI)(Linhas("DTOEscolaAutonomiaMISI", "Fk_Escola", IDEscola))
            Dados.Tipos_Pararelismo = Carrega(Of DTOEscolaParalelismoMISI)(Linhas("DTOEscolaParalelismoMISI", "Fk_Escola", IDEscola))
            Dados.Tipos_Contratos = Linhas("Tipos_Contratos", "Fk_Escola", IDEscola).Select(Function(L) Texto(L, "Contrato")).ToList()
            Return Dados
        End Function

    End Class

End Namespace
