' Builds one XML element per student for a school and school year by reading records through the
' data layer and turning each into an Aluno element. DadosAlunos drives the process. For each
' record it calls the element builders in a fixed order and hands the pieces to Raiz, which nests
' them as Identificacao, Contacto, Filiacao, InformacaoEscolar and OutraInformacao. The
' module-level service object is shared by DadosAlunos, Matricula and Turmas. Matricula and
' OutraInformacao also load DAL records by id. Optional parts are kept as Nothing and passed to
' XElement.Add, which ignores null content, so absent data produces no element instead of an empty
' one.
Imports System.Xml.Schema
Imports InovarDal
Imports InovarProfissionalDAL
Imports System.Xml.Linq

Public Module Aluno

    ''' <summary>
    ''' Module fields are shared, so this single service instance serves every call to DadosAlunos,
    ''' Matricula and Turmas for the life of the process.
    ''' </summary>
    Dim ServicoMISI As New InovarProfissionalDAL.DAL.MISIService()


    ''' <summary>
    ''' Returns one Aluno element per record returned by the service, in the same order; an empty
    ''' record list yields an empty list. DataInicio and DataFim are only passed on to Matricula,
    ''' while DataMaxima is passed both to the service query here and to Matricula.
    ''' </summary>
    Public Function DadosAlunos(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal MomentoExportacao As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal DataMaxima As String) As List(Of XElement)

        Dim listaAlunos As List(Of DALDTOs.DTODadosAlunoMISI)
        ' The candidate students are filtered by school, school year and the DataMaxima cut-off
        ' inside the service, not in this module.
        listaAlunos = ServicoMISI.DaListaAlunosParaExportacaoMISI(IDEscola, AnoLectivo, DataMaxima)


        Dim listaElementosXMLAluno As New List(Of XElement)
        ' These three variables live outside the loop, so each branch below must assign them on
        ' every pass; otherwise a student with no father, mother or guardian data would inherit
        ' the previous student's element.
        Dim elementoPai As XElement = Nothing
        Dim elementoMae As XElement = Nothing
        Dim EE As XElement = Nothing

        Dim ParentescoDal As DALMISI.Parentesco_Misi
        Dim ParentescoMisi As String = ""

        For Each ItemLista As DALDTOs.DTODadosAlunoMISI In listaAlunos


            'Estrutura do elemento Identificacao
            Dim XElementIdentificacao As XElement = Identificacao(ItemLista.Nome_Aluno, ItemLista.Tipo_Identificacao, ItemLista.Numero_Identificacao, IIf(ItemLista.Data_Nascimento = "", Date.Now, ItemLista.Data_Nascimento), ItemLista.Nacionalidade_Aluno, ItemLista.Naturalidade_Aluno, ItemLista.Sexo_Aluno)

            'Estrutura do elemento Contacto 
            Dim XElementContacto As XElement = Contacto(ItemLista.Morada_Aluno, ItemLista.Codigo_Postal, ItemLista.Telefone_Aluno, ItemLista.Email_Aluno)

            'Estrutura do elemento Pai
            If ItemLista.Tem_Pai = True Then
                ' The Pai element is only built when the record says a father exists; a Nothing
                ' here makes Raiz leave Pai out of Filiacao.
                elementoPai = Pai(ItemLista.Naturalidade_Pai, ItemLista.Nacionalidade_Pai, ItemLista.Formacao_Pai, ItemLista.Profissao_Pai, ItemLista.Emprego_Pai)
            Else
                ' Explicitly cleared so the previous iteration's father element is not reused.
                elementoPai = Nothing
            End If

            'Estrutura do elemento Mae
            If ItemLista.Tem_Mae = True Then
                ' Same rule as the father: Mae is built only when Tem_Mae is True, and is
                ' otherwise cleared to Nothing.
                elementoMae = Mae(ItemLista.Naturalidade_Mae, ItemLista.Nacionalidade_Mae, ItemLista.Formacao_Mae, ItemLista.Profissao_Mae, ItemLista.Emprego_Mae)
            Else
                elementoMae = Nothing
            End If

            'Estrutura do Elemento Encarregado Educacao
            EE = Nothing
            ' The record's guardian code is looked up through Parentesco_Misi, and its CodPar text
            ' is what gets written to the Parentesco element.
            ParentescoDal = New DALMISI.Parentesco_Misi(ItemLista.Codigo_EE)
            ParentescoMisi = ParentescoDal.CodPar

            ' Codes "1" and "2" produce a guardian element with only Parentesco. Any other code,
            ' including an empty CodPar, goes to the longer overload, which also writes a DadosEE
            ' block with the guardian's own five fields.
            If ParentescoMisi = "1" Or ParentescoMisi = "2" Then
                'Se o encarregado de educação for o pai ou a mãe não é necessário fornecer mais dados nos ajustes.
                EE = EncarregadoEducacao(ParentescoMisi)
            Else
                EE = EncarregadoEducacao(ParentescoMisi, ItemLista.Naturalidade_EE, ItemLista.Nacionalidade_EE, ItemLista.Formacao_EE, ItemLista.Profissao_EE, ItemLista.Emprego_EE)
            End If

            'Estrutura do Elemento Matricula
            Dim XElementMatricula As XElement = Matricula(ItemLista.PK_Matricula, ItemLista.PK_Turma, ItemLista.PK_Aluno, AnoLectivo, MomentoExportacao, DataInicio, DataFim, DataMaxima)

            'Estrutura do Elemento Extras
            Dim XElementExtras As XElement = OutraInformacao(ItemLista.PK_Aluno, ItemLista.PK_Matricula)

            'Estrutura do Elemento Aluno
            Dim XElementAluno As XElement = Raiz(XElementIdentificacao, XElementContacto, elementoPai, elementoMae, EE, XElementMatricula, XElementExtras)

            'Adição à escola
            listaElementosXMLAluno.Add(XElementAluno)

        Next


        ' The caller receives detached elements and decides how to place them under a parent.
        Return listaElementosXMLAluno

    End Function

    ''' <summary>
    ''' Child order is fixed: Identificacao, Contacto, Filiacao, then InformacaoEscolar and
    ''' OutraInformacao. Filiacao is always written, even when pai, mae and encarregadoEducacao are
    ''' all Nothing, in which case it is an empty element.
    ''' </summary>
    Public Function Raiz(ByVal identificacao As XElement, ByVal contacto As XElement,
                         ByVal pai As XElement, ByVal mae As XElement,
                         ByVal encarregadoEducacao As XElement, ByVal matricula As XElement, ByVal extras As XElement) As XElement

        ' XNamespace.Get("") is the empty namespace, so every element name in this module carries
        ' no namespace. The same call is repeated in each builder.
        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim elementoAluno As XElement = New XElement(nsSchema.GetName("Aluno"))
        elementoAluno.Add(identificacao)
        elementoAluno.Add(contacto)


        ' Pai, Mae and the guardian are grouped in this order; any of them that is Nothing is
        ' skipped by Add.
        Dim parentescos As New XElement(nsSchema.GetName("Filiacao"))
        parentescos.Add(pai)
        parentescos.Add(mae)
        parentescos.Add(encarregadoEducacao)
        elementoAluno.Add(parentescos)

        elementoAluno.Add(matricula)
        elementoAluno.Add(extras)

        Return elementoAluno

    End Function

    ''' <summary>
    ''' Writes Morada and CodigoPostal always, even when empty. Telefone and Email follow only when
    ''' they pass the checks below, so the child order is Morada, CodigoPostal, Telefone, Email with
    ''' the last two optional.
    ''' </summary>
    Public Function Contacto(ByVal morada As String, ByVal codigoPostalLocalidade As String, ByVal telefone As String, ByVal email As String) As XElement

        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim filho As XElement
        Dim telef As XElement = Nothing
        Dim em As XElement = Nothing


        If Trim(telefone) <> "" Then

            ' A phone number is kept only when the trimmed text is numeric and exactly 9
            ' characters long. For example, " 912345678 " becomes "912345678", while an 8-digit
            ' value is dropped silently with no error.
            If IsNumeric(Trim(telefone)) And Len(Trim(telefone)) = 9 Then

                filho = New XElement(nsSchema.GetName("Telefone"))

                filho.Add(Trim(telefone))

                telef = filho

            End If

        End If

        If Trim(email) <> "" Then

            ' Unlike the phone, the email is written untrimmed; only an all-blank value is left
            ' out.
            filho = New XElement(nsSchema.GetName("Email"))

            filho.Add(email)

            em = filho

        End If

        Dim pai As New XElement(nsSchema.GetName("Contacto"))

        filho = New XElement(nsSchema.GetName("Morada"))

        filho.Add(morada)

        pai.Add(filho)

        filho = New XElement(nsSchema.GetName("CodigoPostal"))

        filho.Add(codigoPostalLocalidade)

        pai.Add(filho)


        ' telef and em are still Nothing when their checks failed, and adding Nothing leaves
        ' Contacto without those children.
        pai.Add(telef)

        pai.Add(em)

        Contacto = pai

    End Function

    ''' <summary>
    ''' Children are written in a fixed order: Nome, DocIdent with a Tipo attribute, DataNascimento,
    ''' Nacionalidade, Naturalidade and Sexo. DadosAlunos passes Date.Now as the birth date when the
    ''' record's Data_Nascimento is an empty string.
    ''' </summary>
    Public Function Identificacao(ByVal nome As String, ByVal tipoIdentificacao As String,
                                   ByVal numeroIdentificacao As String, ByVal dataNascimento As Date,
                                   ByVal nacionalidade As String, ByVal naturalidade As String, ByVal sexo As String) As XElement

        'Cria um namespace, assumindo que não existe outro definido
        Dim nsSchema As XNamespace = XNamespace.Get("")

        'Declaração inicial do elemento raiz e tipo
        Dim raiz As XElement = New XElement(nsSchema.GetName("Identificacao"))

        Dim filho As XElement
        filho = New XElement(nsSchema.GetName("Nome"))
        filho.Add(nome)
        raiz.Add(filho)

        'Declaração e preenchimento de atributos e valores associados ao elemento.
        'Notar que é necessário substituir espaços, já que o atributo tem de ser uma variável de valores únicos, não sendo permitido espaços
        'no uso das letras a maiúsculas e minúsculas.
        filho = New XElement(nsSchema.GetName("DocIdent"))
        filho.Add(New XAttribute(nsSchema.GetName("Tipo"), tipoIdentificacao))
        ' Every space is removed from the document number, not only the leading and trailing ones;
        ' for example, "12 345 678" is written as "12345678".
        filho.Add(Replace(numeroIdentificacao, " ", ""))
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("DataNascimento"))
        ' The date goes through UtilXml.FormataData, the same helper used for every date attribute
        ' in this module, so all dates share one text format.
        filho.Add(UtilXml.FormataData(dataNascimento))
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("Nacionalidade"))
        filho.Add(nacionalidade)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("Naturalidade"))
        filho.Add(naturalidade)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("Sexo"))
        filho.Add(sexo)
        raiz.Add(filho)


        Identificacao = raiz

    End Function

    ''' <summary>
    ''' Writes five children in a fixed order. Empty or null values still produce their element,
    ''' because Add of a null string adds nothing but the child element itself is still appended.
    ''' </summary>
    Public Function Pai(ByVal naturalidade As String, ByVal nacionalidade As String,
                             ByVal formacaoAcademica As String, ByVal profissao As String, ByVal situacaoEmprego As String) As XElement

        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim raiz As XElement = New XElement(nsSchema.GetName("Pai"))
        Dim filho As XElement


        filho = New XElement(nsSchema.GetName("Naturalidade"))
        filho.Add(naturalidade)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("Nacionalidade"))
        filho.Add(nacionalidade)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("FormacaoAcademica"))
        filho.Add(formacaoAcademica)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("Profissao"))
        filho.Add(profissao)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("SituacaoEmprego"))
        filho.Add(situacaoEmprego)
        raiz.Add(filho)


        Pai = raiz

    End Function

    ''' <summary>
    ''' Mirrors Pai field for field; only the root name differs, so a change to one usually has to
    ''' be repeated in the other.
    ''' </summary>
    Public Function Mae(ByVal naturalidade As String, ByVal nacionalidade As String,
                                   ByVal formacaoAcademica As String, ByVal profissao As String, ByVal situacaoEmprego As String) As XElement

        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim raiz As XElement = New XElement(nsSchema.GetName("Mae"))
        Dim filho As XElement


        filho = New XElement(nsSchema.GetName("Naturalidade"))
        filho.Add(naturalidade)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("Nacionalidade"))
        filho.Add(nacionalidade)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("FormacaoAcademica"))
        filho.Add(formacaoAcademica)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("Profissao"))
        filho.Add(profissao)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("SituacaoEmprego"))
        filho.Add(situacaoEmprego)
        raiz.Add(filho)


        Mae = raiz

    End Function

    ''' <summary>
    ''' Overload used for guardians other than codes "1" and "2": Parentesco first, then a DadosEE
    ''' wrapper holding the same five fields that Pai and Mae write directly.
    ''' </summary>
    Public Function EncarregadoEducacao(ByVal parentesco As String, ByVal naturalidade As String,
                                        ByVal nacionalidade As String, ByVal formacaoAcademica As String,
                                        ByVal profissao As String, ByVal situacaoEmprego As String) As XElement

        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim raiz As XElement = New XElement(nsSchema.GetName("EncarregadoEducacao"))
        Dim filho As XElement


        filho = New XElement(nsSchema.GetName("Parentesco"))
        filho.Add(parentesco)
        raiz.Add(filho)

        Dim pai As New XElement(nsSchema.GetName("DadosEE"))

        filho = New XElement(nsSchema.GetName("Naturalidade"))
        filho.Add(naturalidade)
        pai.Add(filho)

        filho = New XElement(nsSchema.GetName("Nacionalidade"))
        filho.Add(nacionalidade)
        pai.Add(filho)

        filho = New XElement(nsSchema.GetName("FormacaoAcademica"))
        filho.Add(formacaoAcademica)
        pai.Add(filho)

        filho = New XElement(nsSchema.GetName("Profissao"))
        filho.Add(profissao)
        pai.Add(filho)

        filho = New XElement(nsSchema.GetName("SituacaoEmprego"))
        filho.Add(situacaoEmprego)
        pai.Add(filho)

        raiz.Add(pai)

        EncarregadoEducacao = raiz

    End Function

    ''' <summary>
    ''' Short overload for when the guardian is the father or the mother: only Parentesco is
    ''' written, with no DadosEE block.
    ''' </summary>
    Public Function EncarregadoEducacao(ByVal parentesco As String) As XElement

        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim raiz As XElement = New XElement(nsSchema.GetName("EncarregadoEducacao"))
        Dim filho As XElement


        filho = New XElement(nsSchema.GetName("Parentesco"))
        filho.Add(parentesco)
        raiz.Add(filho)

        EncarregadoEducacao = raiz

    End Function

    ''' <summary>
    ''' Builds InformacaoEscolar in this order: EnsinoMatricula, NumeroMatriculas, optional
    ''' SituacaoActual, optional TransferidoPara, TrabEstudante, BeneficiarioSASE, PlanosDespacho50,
    ''' NecessidadesEspeciais and InscricaoTurmas. Data comes from the service, the enrolment and
    ''' class records, and Turmas.
    ''' </summary>
    Public Function Matricula(ByVal IDMatricula As Integer, ByVal IDTurma As Integer, ByVal IDAluno As Integer, ByVal AnoLectivo As Integer,
                              ByVal MomentoExportacao As Integer, ByVal DataInicioAnoLectivo As Date, ByVal DataFimAnoLectivo As Date,
                              ByVal DataMaxima As String) As XElement

        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim raiz As XElement = New XElement(nsSchema.GetName("InformacaoEscolar"))
        Dim filho As XElement

        'MISI-FEV16
        Dim numeroMatriculas As Integer = ServicoMISI.DaNumeroMatriculasAlunos(IDAluno, IDTurma)
        ' These defaults are what gets written when the enrolment record has no value for the
        ' matching field.
        Dim TrabalhadorEstudante As String = "false"
        Dim EscalaoASE As Integer = 0
        Dim Alunocomnee As String = "false"
        Dim despacho50_2005 As Integer = 0

        ' The service returns '#'-separated text. Field 0 is the situation code and field 1 a date
        ' that may be empty; fields 2 and 3 are read only for code 8. A non-numeric field 0 makes
        ' CInt throw, and a missing field makes the array index throw.
        Dim DadosSituacaoMatriculas As String() = Split(ServicoMISI.DaValoresSituacaoMatriculaAluno(IDMatricula, DataMaxima, True), "#")

        Dim DataAntecipadaMatricula As String = ""
        Dim situacaoActual As XElement = Nothing

        Dim TransferidoPara As XElement = Nothing

        ' Only codes 1, 6, 7, 8 and 9 produce SituacaoActual. Any other code leaves situacaoActual
        ' as Nothing, so the element is omitted.
        Select Case CInt(DadosSituacaoMatriculas(0))

            Case 1

                ' For code 1 at export moment 3, the written code is replaced by the one returned
                ' from DaCodMISISituacaoMatriculaConcluiuCurso. Its date defaults to
                ' DataFimAnoLectivo, rather than the date field from the service.
                If MomentoExportacao = 3 Then

                    Dim CodMISINovaSituacaoMatricula As Integer = ServicoMISI.DaCodMISISituacaoMatriculaConcluiuCurso(IDMatricula)

                    Dim dataalteracaosituacao As Date = DataFimAnoLectivo

                    ' Only a replacement code of 4 looks up the Habilitacao record; when that
                    ' record has a DataCartaCurso, that date overrides the end-of-year date.
                    If CodMISINovaSituacaoMatricula = 4 Then

                        Dim DLlHabilitacao As New DAL.Habilitacao(DAL.Habilitacao.Columns.Fk_Matricula, IDMatricula)

                        If DLlHabilitacao.DataCartaCursoHasValue Then
                            dataalteracaosituacao = DLlHabilitacao.DataCartaCurso
                        End If
                    End If

                    Dim elemento As New XElement(nsSchema.GetName("SituacaoActual"))
                    elemento.Add(New XAttribute(nsSchema.GetName("DataAnotacao"), UtilXml.FormataData(dataalteracaosituacao)))
                    elemento.Add(CodMISINovaSituacaoMatricula)
                    situacaoActual = elemento

                Else

                    ' An empty date field is replaced by today's date. Because
                    ' DataAntecipadaMatricula is a String, the date is first converted to text and
                    ' then formatted.
                    DataAntecipadaMatricula = DadosSituacaoMatriculas(1)
                    If DataAntecipadaMatricula = "" Then
                        DataAntecipadaMatricula = Date.Today
                    End If

                    Dim elemento As New XElement(nsSchema.GetName("SituacaoActual"))
                    elemento.Add(New XAttribute(nsSchema.GetName("DataAnotacao"), UtilXml.FormataData(DataAntecipadaMatricula)))
                    elemento.Add("1")
                    situacaoActual = elemento

                End If

            ' Code 6 is the only situation written without a DataAnotacao attribute.
            Case 6

                Dim elemento As New XElement(nsSchema.GetName("SituacaoActual"))
                elemento.Add("6")
                situacaoActual = elemento

            Case 7

                DataAntecipadaMatricula = DadosSituacaoMatriculas(1)
                If DataAntecipadaMatricula = "" Then
                    DataAntecipadaMatricula = Date.Today
                End If

                Dim elemento As New XElement(nsSchema.GetName("SituacaoActual"))
                elemento.Add(New XAttribute(nsSchema.GetName("DataAnotacao"), UtilXml.FormataData(DataAntecipadaMatricula)))
                elemento.Add("7")
                situacaoActual = elemento

            ' Code 8 also produces TransferidoPara, with field 3 as the Destino attribute and
            ' field 2 as its value. The service text therefore needs at least four '#'-separated
            ' fields for this code.
            Case 8

                DataAntecipadaMatricula = DadosSituacaoMatriculas(1)
                If DataAntecipadaMatricula = "" Then
                    DataAntecipadaMatricula = Date.Today
                End If

                Dim elemento As New XElement(nsSchema.GetName("SituacaoActual"))
                elemento.Add(New XAttribute(nsSchema.GetName("DataAnotacao"), UtilXml.FormataData(DataAntecipadaMatricula)))
                elemento.Add("8")
                situacaoActual = elemento

                elemento = New XElement(nsSchema.GetName("TransferidoPara"))
                elemento.Add(New XAttribute(nsSchema.GetName("Destino"), DadosSituacaoMatriculas(3)))
                elemento.Add(DadosSituacaoMatriculas(2))
                TransferidoPara = elemento

            Case 9

                DataAntecipadaMatricula = DadosSituacaoMatriculas(1)
                If DataAntecipadaMatricula = "" Then
                    DataAntecipadaMatricula = Date.Today
                End If

                Dim elemento As New XElement(nsSchema.GetName("SituacaoActual"))
                elemento.Add(New XAttribute(nsSchema.GetName("DataAnotacao"), UtilXml.FormataData(DataAntecipadaMatricula)))
                elemento.Add("9")
                situacaoActual = elemento

        End Select

        Dim matriculaDados As New DAL.Matricula(IDMatricula)

        'MISI-FEV16
        Dim AlunoTSE As New DALIDENT.IdentAluno(IDAluno)

        'MISI-FEV16
        If matriculaDados.TrabalhadorEstudanteHasValue = True Then
            ' TrabEstudante is "true" only when the flag has a value and that value is True; a
            ' null or False flag leaves "false".
            If matriculaDados.TrabalhadorEstudante = True Then
                TrabalhadorEstudante = "true"
            End If
        End If

        'MISI-FEV16
        If matriculaDados.AlunoComNEEHasValue = True Then
            If matriculaDados.AlunoComNEE = True Then
                Alunocomnee = "true"
            End If
        End If

        ' Letter "A" maps to 2 and "B" to 1, so the higher letter gets the lower number. Any other
        ' value, including empty, leaves 0.
        If matriculaDados.EscalaoAse = "A" Then
            EscalaoASE = 2
        ElseIf matriculaDados.EscalaoAse = "B" Then
            EscalaoASE = 1
        End If

        'MISI-FEV16
        If matriculaDados.Despacho50_2005HasValue = True Then
            ' A missing value is written as 0.
            despacho50_2005 = matriculaDados.Despacho50_2005
        End If

        ' Turmas lists every class the student has in the school year, not just IDTurma, so
        ' InscricaoTurmas can hold several Turma elements.
        Dim XElementTurmas As List(Of XElement) = Turmas(IDAluno, AnoLectivo)
        Dim ano As Integer = 0
        Dim curso As Integer = 0

        ' The class's Fk_Ano is mapped 14→1, 15→2 and 16→3; for example, Fk_Ano 15 writes Ano 2.
        ' Any other value leaves Ano at 0.
        Dim TurmaDados As New DAL.Turma(IDTurma)

        Select TurmaDados.Fk_Ano
            Case 14
                ano = 1
            Case 15
                ano = 2
            Case 16
                ano = 3
        End Select

        'MISI-FEV16
        Dim CursoDados As New DAL.Curso(ServicoMISI.DaIDCursoPelaTurma(IDTurma))

        'MISI-FEV16
        curso = CursoDados.Cod_Me

        'MISI-FEV16
        Dim EnsinoMatricula As New XElement(nsSchema.GetName("EnsinoMatricula"))
        Dim SecundarioMatricula As New XElement(nsSchema.GetName("Secundario"))
        Dim ProfissionalMatricula As New XElement(nsSchema.GetName("Profissional"))
        ' Despite its name, this variable first holds Ano and is then reused for Curso. Both go
        ' inside Profissional, which sits inside Secundario and then EnsinoMatricula.
        Dim elementoSecundario As New XElement(nsSchema.GetName("Ano"))
        elementoSecundario.Add(ano)
        ProfissionalMatricula.Add(elementoSecundario)
        elementoSecundario = New XElement(nsSchema.GetName("Curso"))
        elementoSecundario.Add(curso)
        ProfissionalMatricula.Add(elementoSecundario)
        SecundarioMatricula.Add(ProfissionalMatricula)
        EnsinoMatricula.Add(SecundarioMatricula)
        raiz.Add(EnsinoMatricula)

        filho = New XElement(nsSchema.GetName("NumeroMatriculas"))
        filho.Add(numeroMatriculas)
        raiz.Add(filho)

        ' Both of these may be Nothing, depending on the situation code above; in that case
        ' nothing is added.
        raiz.Add(situacaoActual)
        raiz.Add(TransferidoPara)

        'MISI-FEV16
        filho = New XElement(nsSchema.GetName("TrabEstudante"))
        filho.Add(TrabalhadorEstudante)
        raiz.Add(filho)

        'MISI-FEV16
        filho = New XElement(nsSchema.GetName("BeneficiarioSASE"))
        ' Written as the number 0, 1 or 2 from the EscalaoAse mapping above.
        filho.Add(EscalaoASE)
        raiz.Add(filho)

        'MISI-FEV16
        filho = New XElement(nsSchema.GetName("PlanosDespacho50"))
        filho.Add(despacho50_2005)
        raiz.Add(filho)

        'MISI-FEV16
        filho = New XElement(nsSchema.GetName("NecessidadesEspeciais"))
        filho.Add(Alunocomnee)
        raiz.Add(filho)

        filho = New XElement(nsSchema.GetName("InscricaoTurmas"))
        ' Adding a List adds each Turma as a direct child; a student with no classes gets an empty
        ' InscricaoTurmas element.
        filho.Add(XElementTurmas)
        raiz.Add(filho)

        Matricula = raiz

    End Function

    ''' <summary>
    ''' Produces one Turma element per record returned by DaTurmasDisciplinasAluno. Each has a
    ''' Principal attribute, which is always "true", then Turma_ID, ContratoME and one Disciplina
    ''' per discipline. The XName values are built once and reused for every element.
    ''' </summary>
    Public Function Turmas(ByVal IDAluno As Integer, ByVal AnoLectivo As Integer) As List(Of XElement)


        Dim ns As XNamespace = XNamespace.Get("")
        Dim dsl As XName = ns.GetName("Disciplina")
        Dim tur As XName = ns.GetName("Turma")
        Dim tup As XName = ns.GetName("Principal")
        Dim idt As XName = ns.GetName("Turma_ID")

        Dim cme As XName = ns.GetName("ContratoME")


        Dim list As New List(Of XElement)
        Dim ListaTurmaDisciplinasDoAluno As List(Of DALDTOs.DTODisciplinasTurmasAlunoMISI)


        ListaTurmaDisciplinasDoAluno = ServicoMISI.DaTurmasDisciplinasAluno(IDAluno, AnoLectivo)


        For Each item As DALDTOs.DTODisciplinasTurmasAlunoMISI In ListaTurmaDisciplinasDoAluno

            Dim disciplinas As New List(Of XElement)

            For Each disc As DALDTOs.DTODisciplinasTurma In item.Lista_Disciplinas

                Dim elementoDisciplina As New XElement(dsl)
                elementoDisciplina.Add(disc.NomeExtenso)

                disciplinas.Add(elementoDisciplina)

            Next


            Dim elementoTurma As New XElement(tur)
            elementoTurma.Add(New XAttribute(tup, "true"))

            Dim elementoTurmaID As New XElement(idt)
            elementoTurmaID.Add(item.Turma_ID)
            elementoTurma.Add(elementoTurmaID)

            Dim elementoContratoME As New XElement(cme)
            elementoContratoME.Add(item.Contrato_ME)
            elementoTurma.Add(elementoContratoME)

            ' The disciplines come after ContratoME inside Turma, each holding the discipline's
            ' NomeExtenso.
            elementoTurma.Add(disciplinas)


            list.Add(elementoTurma)

        Next

        Turmas = list

    End Function

    ''' <summary>
    ''' Builds OutraInformacao with FreguesiaResidencia, Computador and Internet always present.
    ''' These are followed by NISS, NCGA, EscalaoAbonoFamilia, eIniciativasASE, Simples_Desenv and
    ''' Cooperacao, each only when its conditions below are met.
    ''' </summary>
    Public Function OutraInformacao(ByVal IDAluno As Integer, ByVal IDMatricula As Integer) As XElement

        Dim nsSchema As XNamespace = XNamespace.Get("")
        Dim filho As XElement
        Dim neto As XElement

        Dim Ncga As XElement = Nothing
        Dim Niss As XElement = Nothing
        Dim Einiciativas As XElement = Nothing
        Dim escalaoAbonoFamilia As XElement = Nothing
        Dim capitacao As XElement = Nothing
        Dim cooperacao As XElement = Nothing
        Dim deOutrasInformacoes As XElement = Nothing

        ' Six-character default written when the student has no parish of residence; a known
        ' parish's CodFreg is passed through ColocaZerosAEsquerda with length 6 instead.
        Dim IDFREG As String = "000000"
        Dim computador As Boolean = False
        Dim Internet As Boolean = False

        Dim Aluno As New DALIDENT.IdentAluno(IDAluno)


        ' AndAlso keeps Id_Freguesia_Residencia from being read when it has no value, and a stored
        ' 0 is treated the same as no parish.
        If Aluno.Id_Freguesia_ResidenciaHasValue = True AndAlso Aluno.Id_Freguesia_Residencia <> 0 Then

            Dim FregMisi As New DALMISI.Freguesias_Misi(Aluno.Id_Freguesia_Residencia)

            IDFREG = UtilXml.ColocaZerosAEsquerda(FregMisi.CodFreg, 6)

        End If

        Dim Matricula As New DAL.Matricula(IDMatricula)

        'MISI-FEV16
        If Matricula.TemComputadorHasValue = True Then
            If Matricula.TemComputador = True Then
                computador = True
            End If
        End If

        'MISI-FEV16
        If Matricula.TemInternetHasValue = True Then
            If Matricula.TemInternet = True Then
                Internet = True
            End If
        End If

        ' SubsidioEntidade 2 writes NISS and 3 writes NCGA, each from SubsidioNumero with length
        ' 11. Any other value, or no value, writes neither, so at most one of the two appears.
        If Aluno.SubsidioEntidadeHasValue = True Then
            Select Case Aluno.SubsidioEntidade
                Case 2
                    filho = New XElement(nsSchema.GetName("NISS"))
                    filho.Add(UtilXml.ColocaZerosAEsquerda(Aluno.SubsidioNumero, 11))
                    Niss = filho
                Case 3
                    filho = New XElement(nsSchema.GetName("NCGA"))
                    filho.Add(UtilXml.ColocaZerosAEsquerda(Aluno.SubsidioNumero, 11))
                    Ncga = filho
            End Select
        End If

        'MISI-FEV16
        If Matricula.EscalaoEIniciativas <> "" Then

            ' "A"→"2", "B"→"1", "C"→"3", and any other non-empty value→"0". An empty
            ' EscalaoEIniciativas is filtered out by the If above, so no eIniciativasASE element
            ' is written.
            Select Case Matricula.EscalaoEIniciativas
                Case "A"
                    filho = New XElement(nsSchema.GetName("eIniciativasASE"))
                    filho.Add("2")
                    Einiciativas = filho
                Case "B"
                    filho = New XElement(nsSchema.GetName("eIniciativasASE"))
                    filho.Add("1")
                    Einiciativas = filho
                Case "C"
                    filho = New XElement(nsSchema.GetName("eIniciativasASE"))
                    filho.Add("3")
                    Einiciativas = filho
                Case Else
                    filho = New XElement(nsSchema.GetName("eIniciativasASE"))
                    filho.Add("0")
                    Einiciativas = filho
            End Select

        End If

        'MISI-FEV16
        If Matricula.EscalaoAbonoFamiliaHasValue = True Then
            ' A stored 0 is treated like a missing value and leaves the element out.
            If Matricula.EscalaoAbonoFamilia <> 0 Then
                filho = New XElement(nsSchema.GetName("EscalaoAbonoFamilia"))
                filho.Add(Matricula.EscalaoAbonoFamilia)
                escalaoAbonoFamilia = filho
            End If
        End If


        'MISI-FEV16
        Select Case Matricula.Fk_ContratoME

            ' Contract type 4 always yields a Simples_Desenv wrapper and type 5 always yields a
            ' Cooperacao wrapper, even if empty. Any other type writes neither.
            Case 4

                Dim cap As XElement = Nothing

                Dim filhico As XElement

                If Matricula.Capitacao_DesenvolvimentoHasValue = True Then
                    If Matricula.Capitacao_Desenvolvimento <> 0 Then
                        filho = New XElement(nsSchema.GetName("Capitacao"))
                        ' The formatted value has any comma replaced by a dot; for example,
                        ' "125,50" becomes "125.50". A Capitacao of 0, or no value, leaves
                        ' Simples_Desenv empty.
                        filho.Add(Replace(UtilXml.ColocaZerosNasCasasDecimais(Matricula.Capitacao_Desenvolvimento), ",", "."))
                        cap = filho
                    End If
                End If

                filhico = New XElement(nsSchema.GetName("Simples_Desenv"))
                filhico.Add(cap)
                capitacao = filhico

            Case 5

                Dim coop As XElement = Nothing

                Dim filhico As XElement

                ' When Encaminhamento_Cooperacao is DBNull, coop stays Nothing and Cooperacao is
                ' written empty. For "true", DataInicio and DataValidade are each added only when
                ' their date has a value, giving four shapes. Any other value writes "false" with
                ' no dates.
                If Matricula.Encaminhamento_Cooperacao IsNot DBNull.Value Then
                    If Matricula.Encaminhamento_Cooperacao = "true" Then
                        If Matricula.Inicio_CooperacaoHasValue = True Then
                            If Matricula.Validade_CooperacaoHasValue = True Then
                                filho = New XElement(nsSchema.GetName("Encaminhamento"))
                                filho.Add(New XAttribute(nsSchema.GetName("DataInicio"), UtilXml.FormataData(Matricula.Inicio_Cooperacao)))
                                filho.Add(New XAttribute(nsSchema.GetName("DataValidade"), UtilXml.FormataData(Matricula.Validade_Cooperacao)))
                                filho.Add("true")
                                coop = filho
                            Else
                                filho = New XElement(nsSchema.GetName("Encaminhamento"))
                                filho.Add(New XAttribute(nsSchema.GetName("DataInicio"), UtilXml.FormataData(Matricula.Inicio_Cooperacao)))
                                filho.Add("true")
                                coop = filho
                            End If
                        Else

                            If Matricula.Validade_CooperacaoHasValue = True Then
                                filho = New XElement(nsSchema.GetName("Encaminhamento"))
                                filho.Add(New XAttribute(nsSchema.GetName("DataValidade"), UtilXml.FormataData(Matricula.Validade_Cooperacao)))
                                filho.Add("true")
                                coop = filho
                            Else
                                filho = New XElement(nsSchema.GetName("Encaminhamento"))
                                filho.Add("true")
                                coop = filho
                            End If

                        End If
                    Else
                        filho = New XElement(nsSchema.GetName("Encaminhamento"))
                        filho.Add("false")
                        coop = filho
                    End If
                End If

                filhico = New XElement(nsSchema.GetName("Cooperacao"))
                filhico.Add(coop)
                cooperacao = filhico

        End Select


        ' The optional elements built above are appended after the three fixed ones, in the order
        ' below; those still Nothing are skipped.
        filho = New XElement(nsSchema.GetName("OutraInformacao"))

        neto = New XElement(nsSchema.GetName("FreguesiaResidencia"))
        neto.Add(IDFREG)
        filho.Add(neto)

        neto = New XElement(nsSchema.GetName("Computador"))
        ' The Boolean is converted to the element's text through UtilXml.T, the same helper used
        ' for Internet.
        neto.Add(UtilXml.T(computador))
        filho.Add(neto)

        neto = New XElement(nsSchema.GetName("Internet"))
        neto.Add(UtilXml.T(Internet))
        filho.Add(neto)

        filho.Add(Niss)
        filho.Add(Ncga)
        filho.Add(escalaoAbonoFamilia)
        filho.Add(Einiciativas)
        filho.Add(deOutrasInformacoes)
        filho.Add(capitacao)
        filho.Add(cooperacao)
        OutraInformacao = filho

    End Function

End Module
