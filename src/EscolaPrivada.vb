' Builds the XML report for one private school with LINQ to XML, each public function returning
' one section that the caller composes. Extracao, Caracterizacao and ContratoAssociacao produce
' their sections, and Root places them, with the basic identifiers and a list of student elements,
' inside the EscolaPrivada root. Caracterizacao reads the school record and its characterization
' data, while ContratoAssociacao calls the private helpers, which fetch their data through the
' shared ServicoMisi instance. Every element uses the empty namespace, and the order of the Add
' calls fixes the order of children in the output.
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarDal

Public Module EscolaPrivada
    ''' <summary>
    ''' One MISIService instance, created with the module and shared by every private helper below;
    ''' Caracterizacao instead creates its own EscolaService on each call.
    ''' </summary>
    Dim ServicoMisi As New MISIService

    ''' <summary>
    ''' Assembles the root: the xsi declaration, six scalar children in fixed order, then the
    ''' prebuilt extracao and caracterizacao sections, the student elements wrapped in one Alunos
    ''' element, and finally contrato. A section passed as Nothing is ignored by Add, so that
    ''' element is simply absent, while an empty alunos list still gives an empty Alunos element.
    ''' </summary>
    Public Function Root(ByVal codigo As String, ByVal NIF As String, ByVal AnoEconomico As Integer, ByVal AnoLectivo As String, ByVal momento As String, ByVal tipo As String, ByVal extracao As XElement, ByVal caracterizacao As XElement, ByVal alunos As List(Of XElement), ByVal contrato As XElement) As XElement
        Dim TAG As XElement
        Dim TAGIntermedia As XElement
        ' The empty namespace keeps every name unqualified, so no default xmlns attribute is
        ' written.
        Dim nsdefault As XNamespace = ""
        Dim TAG_EscolaPrivada As XName = nsdefault + "EscolaPrivada"
        Dim TAG_XMLNS_XSI As XName = XNamespace.Xmlns + "xsi"
        Dim TAG_CodEscola As XName = nsdefault + "CodEscola"
        Dim TAG_NIF As XName = nsdefault + "NIF"
        Dim TAG_AnoEconomico As XName = nsdefault + "AnoEconomico"
        Dim TAG_AnoLectivo As XName = nsdefault + "AnoLectivo"
        Dim TAG_Momento As XName = nsdefault + "Momento"
        Dim TAG_Tipo As XName = nsdefault + "Tipo"
        Dim TAG_Alunos As XName = nsdefault + "Alunos"
        TAG = New XElement(TAG_EscolaPrivada)
        ' Declares the xsi prefix for the XML Schema instance namespace on the root, which puts it
        ' in scope for every descendant element.
        TAG.Add(New XAttribute(TAG_XMLNS_XSI, "http://www.w3.org/2001/XMLSchema-instance"))
        TAGIntermedia = New XElement(TAG_CodEscola)
        TAGIntermedia.Add(codigo)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_NIF)
        TAGIntermedia.Add(NIF)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_AnoEconomico)
        ' AnoEconomico is an Integer, and Add stores its text form, so unlike the date fields no
        ' formatting helper is needed here.
        TAGIntermedia.Add(AnoEconomico)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_AnoLectivo)
        TAGIntermedia.Add(AnoLectivo)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_Momento)
        TAGIntermedia.Add(momento)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_Tipo)
        TAGIntermedia.Add(tipo)
        TAG.Add(TAGIntermedia)
        ' These sections are added as given; if an element already has another parent, LINQ to XML
        ' adds a copy of it instead of moving it.
        TAG.Add(extracao)
        TAG.Add(caracterizacao)
        TAGIntermedia = New XElement(TAG_Alunos)
        ' Add enumerates the list, so each student element becomes a direct child of Alunos in
        ' list order.
        TAGIntermedia.Add(alunos)
        TAG.Add(TAGIntermedia)
        TAG.Add(contrato)
        Return TAG
    End Function

    ''' <summary>
    ''' Builds the Extraccao section from the extraction date and the contact details of the person
    ''' responsible. Only the date is transformed, and every string is written as passed, so a
    ''' Nothing string leaves its element empty.
    ''' </summary>
    Public Function Extracao(ByVal data As DateTime, ByVal nome As String, ByVal email As String, ByVal telefone As String, ByVal fax As String, ByVal versao As String) As XElement
        Dim TAG As XElement
        Dim TAGIntermedia As XElement
        Dim nsdefault As XNamespace = ""
        Dim TAG_Extraccao As XName = nsdefault + "Extraccao"
        Dim TAG_DataExtraccao As XName = nsdefault + "DataExtraccao"
        Dim TAG_NomeResponsavel As XName = nsdefault + "NomeResponsavel"
        Dim TAG_EmailResponsavel As XName = nsdefault + "EmailResponsavel"
        Dim TAG_TelefoneResponsavel As XName = nsdefault + "TelefoneResponsavel"
        Dim TAG_FaxResponsavel As XName = nsdefault + "FaxResponsavel"
        Dim TAG_Software_versao As XName = nsdefault + "Software_versao"
        TAG = New XElement(TAG_Extraccao)
        TAGIntermedia = New XElement(TAG_DataExtraccao)
        ' The date goes through UtilXml.FormataData, the same helper used for every date in this
        ' module, so all dates in the report share one text format.
        TAGIntermedia.Add(UtilXml.FormataData(data))
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_NomeResponsavel)
        TAGIntermedia.Add(nome)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_EmailResponsavel)
        TAGIntermedia.Add(email)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_TelefoneResponsavel)
        TAGIntermedia.Add(telefone)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_FaxResponsavel)
        TAGIntermedia.Add(fax)
        TAG.Add(TAGIntermedia)
        TAGIntermedia = New XElement(TAG_Software_versao)
        TAGIntermedia.Add(versao)
        TAG.Add(TAGIntermedia)

        Return TAG
    End Function


    ''' <summary>
    ''' Builds the Caracterizacao section for the school with the given id. It loads the school
    ''' record and its characterization data, and prepares each optional part (NIB, entity members,
    ''' authorization entries) either as an element or as Nothing. It then assembles everything in a
    ''' fixed order, and any optional part still Nothing is dropped by Add.
    ''' </summary>
    Public Function Caracterizacao(ByVal IDEscola As Integer) As XElement
        Dim objEscola As Escola
        Dim DadosEscola As DTOCaracterizacaoEscolaMISI
        Dim nsDefault As XNamespace = ""
        Dim TAGIntermedia As XElement

        Dim ServicoEsc As New EscolaService
        Dim NomeEscola As String = ""
        Dim Morada As String = ""
        Dim CodigoPostal As String = ""
        Dim NIFEscola As String = ""
        Dim NISSEscola As String
        Dim CGAEscola As String

        objEscola = New Escola(IDEscola)
        ' DadosEscola supplies everything not held on the Escola record: entity type and members,
        ' autonomy, parallelism, contract types, authorization entries and authorized capacity.
        DadosEscola = ServicoEsc.DaDadosCaracterizacaoEscola(IDEscola)

        ' The source of the name depends on the school type: a school flagged as private reads
        ' Designacao from the private MISI record, while a non-private school or one with no flag
        ' set reads Nome from the general MISI record, both keyed by Fk_EscolaMISI.
        If objEscola.EscolaPrivadaHasValue Then
            If objEscola.EscolaPrivada Then
                Dim objEscolaPrivada As New EscolasPrivadoMISI(objEscola.Fk_EscolaMISI)
                NomeEscola = objEscolaPrivada.Designacao
            Else
                Dim objEscolaM As New EscolasMISI(objEscola.Fk_EscolaMISI)
                NomeEscola = objEscolaM.Nome
            End If
        Else
            Dim objEscolaM As New EscolasMISI(objEscola.Fk_EscolaMISI)
            NomeEscola = objEscolaM.Nome
        End If


        ' Only CR+LF pairs are replaced by a space, so a multi-line address becomes one line; a
        ' lone line feed stays as it is.
        Morada = Replace(objEscola.Morada, vbCrLf, " ")

        ' A missing or zero postal code key leaves CodigoPostal empty, and an empty CodigoPostal
        ' element is still written.
        If objEscola.Fk_CodigoPostalHasValue Then
            If objEscola.Fk_CodigoPostal <> 0 Then
                Dim objCodPostal As New InovarDal.DALMISI.T_Codigos_Postai(objEscola.Fk_CodigoPostal)
                Dim CP2 As String = ""
                Dim CP3 As String = ""
                Dim localidade As String = ""

                ' The DBNull checks leave each part as an empty string when its column is null, so
                ' the concatenation below never meets DBNull.
                If objCodPostal.Codigo IsNot System.DBNull.Value Then
                    CP2 = objCodPostal.Codigo
                End If
                If objCodPostal.CP3 IsNot System.DBNull.Value Then
                    CP3 = objCodPostal.CP3
                End If
                If objCodPostal.Localidade IsNot System.DBNull.Value Then
                    localidade = objCodPostal.Localidade
                End If

                ' Example: Codigo 1234, CP3 567 and Localidade Vila give "1234-567 Vila"; with CP3
                ' empty the hyphen is dropped, giving "1234 Vila". The space before the locality
                ' is always added, so an empty locality leaves a trailing space.
                CodigoPostal = CP2
                If CP3 <> "" Then CodigoPostal = CodigoPostal & "-" & CP3
                CodigoPostal = CodigoPostal & " " & localidade

            End If
        End If

        ' The NIF is passed to ColocaZerosAEsquerda with a length of 9; the NISS and NCGA values
        ' further down use lengths 11 and 6.
        NIFEscola = UtilXml.ColocaZerosAEsquerda(objEscola.Nif, 9)


        ' NIB stays Nothing unless the column is non-null and non-empty. When it is built, it is
        ' written right after NIF; otherwise no NIB element appears at all.
        Dim NIB As XElement = Nothing
        If objEscola.Nib IsNot System.DBNull.Value Then
            If objEscola.Nib <> "" Then
                Dim TAGNIB_NIB As XName = nsDefault + "NIB"

                TAGIntermedia = New XElement(TAGNIB_NIB)
                TAGIntermedia.Add(objEscola.Nib)
                NIB = TAGIntermedia
            End If
        End If

        Dim ListElementosEntidade As New List(Of XElement)
        ' Member names are listed only for entity type 2. For any other type the list stays empty,
        ' and EntidadeTitular carries just its Designacao.
        If DadosEscola.Cod_TipoEntidade = 2 Then
            Dim TAG_Elementos As XName = nsDefault + "Elementos"

            For Each ElementoEntidade As DTOElementosEntidadeEscolaMISI In DadosEscola.Elementos_Entidade
                TAGIntermedia = New XElement(TAG_Elementos)
                TAGIntermedia.Add(ElementoEntidade.Nome_Elemento)
                ListElementosEntidade.Add(TAGIntermedia)
            Next

        End If

        Dim ListAutonomiaPedagogica As New List(Of XElement)
        Dim TAG_AutonomiaPedagogica As XName = nsDefault + "AutonomiaPedagogica"
        Dim TAG_NivelEnsinoAP As XName = nsDefault + "NivelEnsinoAP"
        Dim TAG_DataAutonomia As XName = nsDefault + "DataAutonomia"
        For Each AutonomiaPedagogica As DTOEscolaAutonomiaMISI In DadosEscola.Tipos_Autonomia
            ' A value of "0" is written as bare text. Any other value also gets the teaching level
            ' and the autonomy date as attributes, and because the date string goes through CDate,
            ' a value that cannot be read as a date throws InvalidCastException and aborts the
            ' whole section.
            If AutonomiaPedagogica.Autonomia_Pedagogica = "0" Then
                TAGIntermedia = New XElement(TAG_AutonomiaPedagogica)
                TAGIntermedia.Add(AutonomiaPedagogica.Autonomia_Pedagogica)
                ListAutonomiaPedagogica.Add(TAGIntermedia)
            Else
                TAGIntermedia = New XElement(TAG_AutonomiaPedagogica)
                TAGIntermedia.Add(New XAttribute(TAG_NivelEnsinoAP, AutonomiaPedagogica.Nivel_Ensino))
                TAGIntermedia.Add(New XAttribute(TAG_DataAutonomia, UtilXml.FormataData(CDate(AutonomiaPedagogica.Data_Autonomia))))
                TAGIntermedia.Add(AutonomiaPedagogica.Autonomia_Pedagogica)
                ListAutonomiaPedagogica.Add(TAGIntermedia)
            End If
        Next

        Dim ListParalelismoPedagogico As New List(Of XElement)
        Dim TAG_ParalelismoPedagogico As XName = nsDefault + "ParalelismoPedagogico"
        Dim TAG_NivelEnsinoPP As XName = nsDefault + "NivelEnsinoPP"
        Dim TAG_DataParalelismo As XName = nsDefault + "DataParalelismo"

        ' Same rule as the autonomy loop: "0" gives a bare element, and anything else adds the
        ' level and a CDate-parsed date as attributes.
        For Each ParalelismoPedagogico As DTOEscolaParalelismoMISI In DadosEscola.Tipos_Pararelismo
            If ParalelismoPedagogico.Paralelismo_Pedagogico = "0" Then
                TAGIntermedia = New XElement(TAG_ParalelismoPedagogico)
                TAGIntermedia.Add(ParalelismoPedagogico.Paralelismo_Pedagogico)
                ListParalelismoPedagogico.Add(TAGIntermedia)
            Else
                TAGIntermedia = New XElement(TAG_ParalelismoPedagogico)
                TAGIntermedia.Add(New XAttribute(TAG_NivelEnsinoPP, ParalelismoPedagogico.Nivel_Ensino))
                TAGIntermedia.Add(New XAttribute(TAG_DataParalelismo, UtilXml.FormataData(CDate(ParalelismoPedagogico.Data_Paralelismo))))
                TAGIntermedia.Add(ParalelismoPedagogico.Paralelismo_Pedagogico)
                ListParalelismoPedagogico.Add(TAGIntermedia)
            End If
        Next

        Dim ListTipoContrato As New List(Of XElement)
        Dim TAG_Contrato As XName = nsDefault + "Contrato"
        ' Writes one Contrato element per contract type, in index order; an empty collection gives
        ' no Contrato elements. The list is added as the last part of the section.
        For count As Integer = 0 To DadosEscola.Tipos_Contratos.Count - 1
            TAGIntermedia = New XElement(TAG_Contrato)
            TAGIntermedia.Add(DadosEscola.Tipos_Contratos(count))
            ListTipoContrato.Add(TAGIntermedia)
        Next

        NISSEscola = UtilXml.ColocaZerosAEsquerda(objEscola.Niss, 11)
        CGAEscola = UtilXml.ColocaZerosAEsquerda(objEscola.NumCGA, 6)

        Dim DataProvisoria As XElement = Nothing
        ' In VB a Nothing string compares equal to "", so a null provisional date is treated as
        ' absent and Data1aAutorizProv is left out.
        If DadosEscola.Data_Provisoria <> "" Then
            Dim TAG_DataProv As XName = nsDefault + "Data1aAutorizProv"

            TAGIntermedia = New XElement(TAG_DataProv)
            TAGIntermedia.Add(UtilXml.FormataData(CDate(DadosEscola.Data_Provisoria)))
            DataProvisoria = TAGIntermedia
        End If

        Dim TituloAlvara As XElement = Nothing
        ' Both the licence name and its date must be non-empty, or NumAlvara is left out; the date
        ' becomes the DataEmissao attribute and the name the element text.
        If DadosEscola.Nome_Alvara <> "" And DadosEscola.Data_Alvara <> "" Then
            Dim TAG_TituloAlvara As XName = nsDefault + "NumAlvara"
            Dim TAG_DataEmissao As XName = nsDefault + "DataEmissao"

            TAGIntermedia = New XElement(TAG_TituloAlvara)
            TAGIntermedia.Add(New XAttribute(TAG_DataEmissao, UtilXml.FormataData(CDate(DadosEscola.Data_Alvara))))
            TAGIntermedia.Add(DadosEscola.Nome_Alvara)
            TituloAlvara = TAGIntermedia
        End If

        Dim NAutorizacao As XElement = Nothing
        ' The definitive authorization follows the same pairing: its number is the text and its
        ' date the DataEmissao attribute, and the element is left out unless both values are
        ' present.
        If DadosEscola.Autorizacao_Def <> "" And DadosEscola.Data_Autorizacao <> "" Then
            Dim TAG_NAutorizacao As XName = nsDefault + "NumAutorizDef"
            Dim TAG_DataEmissao As XName = nsDefault + "DataEmissao"

            TAGIntermedia = New XElement(TAG_NAutorizacao)
            TAGIntermedia.Add(New XAttribute(TAG_DataEmissao, UtilXml.FormataData(CDate(DadosEscola.Data_Autorizacao))))
            TAGIntermedia.Add(DadosEscola.Autorizacao_Def)
            NAutorizacao = TAGIntermedia
        End If


        Dim TAG_Caracterizacao As XName = nsDefault + "Caracterizacao"
        Dim TAG_NomeEscola As XName = nsDefault + "NomeEscola"
        Dim TAG_Morada As XName = nsDefault + "Morada"
        Dim TAG_CodigoPostal As XName = nsDefault + "CodigoPostal"
        Dim TAG_Email As XName = nsDefault + "Email"
        Dim TAG_Telefone As XName = nsDefault + "Telefone"
        Dim TAG_Fax As XName = nsDefault + "Fax"
        Dim TAG_NIF As XName = nsDefault + "NIF"
        Dim TAG_NISS As XName = nsDefault + "NISS"
        Dim TAG_NCGA As XName = nsDefault + "NCGA"
        Dim TAG_EntidadeTitular As XName = nsDefault + "EntidadeTitular"
        Dim TAG_Tipo As XName = nsDefault + "Tipo"
        Dim TAG_Designacao As XName = nsDefault + "Designacao"
        Dim TAG_Autorizacao As XName = nsDefault + "Autorizacao"
        Dim TAG_LotacaoAutorizada As XName = nsDefault + "LotacaoAutorizada"

        Dim TAGCaracterizacao As XElement
        Dim TAGIntermedia2 As XElement

        ' The Adds below fix the child order: name, address, postal code, email, telephone, fax,
        ' NIF, optional NIB, NISS, NCGA, autonomy, parallelism, entity, authorization and
        ' contracts.
        TAGCaracterizacao = New XElement(TAG_Caracterizacao)

        TAGIntermedia = New XElement(TAG_NomeEscola)
        TAGIntermedia.Add(NomeEscola)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_Morada)
        TAGIntermedia.Add(Morada)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_CodigoPostal)
        TAGIntermedia.Add(CodigoPostal)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_Email)
        ' Email, telephone and fax are written straight from the school record, with no
        ' transformation.
        TAGIntermedia.Add(objEscola.Email)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_Telefone)
        TAGIntermedia.Add(objEscola.Telefone)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_Fax)
        TAGIntermedia.Add(objEscola.Fax)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_NIF)
        TAGIntermedia.Add(NIFEscola)
        TAGCaracterizacao.Add(TAGIntermedia)

        ' Add ignores Nothing, so this line adds nothing when no NIB was built.
        TAGCaracterizacao.Add(NIB)

        TAGIntermedia = New XElement(TAG_NISS)
        TAGIntermedia.Add(NISSEscola)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_NCGA)
        TAGIntermedia.Add(CGAEscola)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGCaracterizacao.Add(ListAutonomiaPedagogica)

        TAGCaracterizacao.Add(ListParalelismoPedagogico)

        TAGIntermedia = New XElement(TAG_EntidadeTitular)
        ' The entity type code is written as the Tipo attribute; it is the same value that decided
        ' above whether member names are listed.
        TAGIntermedia.Add(New XAttribute(TAG_Tipo, DadosEscola.Cod_TipoEntidade))
        TAGIntermedia2 = New XElement(TAG_Designacao)
        TAGIntermedia2.Add(DadosEscola.Designacao_Entidade)
        TAGIntermedia.Add(TAGIntermedia2)
        TAGIntermedia.Add(ListElementosEntidade)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_Autorizacao)
        ' Any of these three optional entries that is Nothing is skipped, while LotacaoAutorizada
        ' is always written.
        TAGIntermedia.Add(DataProvisoria)
        TAGIntermedia.Add(TituloAlvara)
        TAGIntermedia.Add(NAutorizacao)
        TAGIntermedia2 = New XElement(TAG_LotacaoAutorizada)
        TAGIntermedia2.Add(DadosEscola.Lotacao_Turmas)
        TAGIntermedia.Add(TAGIntermedia2)
        TAGCaracterizacao.Add(TAGIntermedia)

        TAGCaracterizacao.Add(ListTipoContrato)


        Return TAGCaracterizacao

    End Function


    ''' <summary>
    ''' Builds the ContratoAssociacao section from six helper sections in fixed order: resource
    ''' centres, teacher training, non-teacher training, complementary activities, the canteen
    ''' summary and the class counts. The date range is passed to the training and activity lookups,
    ''' AnoEconomico to the canteen summary and AnoLectivo to the class counts.
    ''' </summary>
    Public Function ContratoAssociacao(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal AnoLectivo As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As XElement
        Dim nsDefault As XNamespace = ""
        Dim TAG As New XElement(nsDefault + "ContratoAssociacao")

        TAG.Add(CentrosRecursos(IDEscola))
        TAG.Add(AccoesFormacao(IDEscola, True, DataInicio, DataFim))
        TAG.Add(AccoesFormacao(IDEscola, False, DataInicio, DataFim))
        TAG.Add(Actividades(IDEscola, DataInicio, DataFim))
        ' Environment.UserName, the account running the process, is passed to the canteen summary
        ' lookup. When MapaApuramento returns Nothing, no Cantina element is added.
        TAG.Add(MapaApuramento(IDEscola, AnoEconomico, Environment.UserName))
        TAG.Add(TurmasAbrangidas(IDEscola, AnoLectivo))

        Return TAG

    End Function

    ''' <summary>
    ''' Lists the school's educational resource centres as CRecEdu elements inside CentrosRecEdu,
    ''' one for each record returned by ServicoMisi; an empty result gives an empty CentrosRecEdu.
    ''' </summary>
    Private Function CentrosRecursos(ByVal IDEscola As Integer) As XElement
        ' <CentrosRecEdu>
        Dim TAG As XElement
        Dim TAGIntermedia As XElement
        Dim TAGIntermedia2 As XElement
        Dim nsDefault As XNamespace = ""
        Dim TAG_Designacao As XName = nsDefault + "Designacao"
        Dim TAG_CRecEdu As XName = nsDefault + "CRecEdu"
        Dim TAG_Tipo As XName = nsDefault + "Tipo"
        Dim TAG_Area As XName = nsDefault + "Area"
        Dim TAG_CapAcolhimento As XName = nsDefault + "CapAcolhimento"
        Dim TAG_NumMedUtentes As XName = nsDefault + "NumMedUtentes"
        Dim TAG_Funcionamento As XName = nsDefault + "Funcionamento"
        Dim TAG_CentrosRecEdu As XName = nsDefault + "CentrosRecEdu"
        Dim Lista As New List(Of XElement)


        For Each CRecursoEdu As DTOCentroRecursoEducativo In ServicoMisi.DaListaRecursosEducativos(IDEscola)
            ' Reset on each pass so that a Designacao built for an earlier type-4 record is not
            ' repeated on the next record.
            TAGIntermedia = Nothing
            ' Only resource type 4 carries a Designacao. For other types the Add of Nothing below
            ' writes nothing, so Tipo is followed directly by Area.
            If CRecursoEdu.Tipo_Recurso = 4 Then
                TAGIntermedia2 = New XElement(TAG_Designacao)
                TAGIntermedia2.Add(CRecursoEdu.Designacao_Recurso)
                TAGIntermedia = TAGIntermedia2
            End If
            ' Each record gets a new CRecEdu, with children in the order Tipo, optional
            ' Designacao, Area, CapAcolhimento, NumMedUtentes and Funcionamento.
            TAG = New XElement(TAG_CRecEdu)
            TAGIntermedia2 = New XElement(TAG_Tipo)
            TAGIntermedia2.Add(CRecursoEdu.Tipo_Recurso)
            TAG.Add(TAGIntermedia2)
            TAG.Add(TAGIntermedia)

            TAGIntermedia2 = New XElement(TAG_Area)
            TAGIntermedia2.Add(CRecursoEdu.Area_Recurso)
            TAG.Add(TAGIntermedia2)
            TAGIntermedia2 = New XElement(TAG_CapAcolhimento)
            TAGIntermedia2.Add(CRecursoEdu.Capacidade_Acolhimento)
            TAG.Add(TAGIntermedia2)
            TAGIntermedia2 = New XElement(TAG_NumMedUtentes)
            TAGIntermedia2.Add(CRecursoEdu.Media_Utentes)
            TAG.Add(TAGIntermedia2)
            TAGIntermedia2 = New XElement(TAG_Funcionamento)
            TAGIntermedia2.Add(CRecursoEdu.Funcionamento_Recurso)
            TAG.Add(TAGIntermedia2)
            Lista.Add(TAG)
        Next

        TAGIntermedia2 = New XElement(TAG_CentrosRecEdu)
        TAGIntermedia2.Add(Lista)

        Return TAGIntermedia2
    End Function


    ''' <summary>
    ''' Builds one training section. Docente True queries type "D" and returns AccoesFormacaoPD with
    ''' AFormPD children, while False queries "ND" and returns AccoesFormacaoPND with AFormPND
    ''' children. Each action carries designation, entity, objectives and duration in that order,
    ''' and DataInicio and DataFim are passed to the service lookup.
    ''' </summary>
    Private Function AccoesFormacao(ByVal IDEscola As Integer, ByVal Docente As Boolean, ByVal DataInicio As Date, ByVal DataFim As Date) As XElement
        Dim TAG As XElement
        Dim TAGIntermedia2 As XElement
        Dim Lista As New List(Of XElement)

        Dim nsDefault As XNamespace = ""
        Dim TAG_AFormPD As XName = nsDefault + "AFormPD"
        Dim TAG_Designacao As XName = nsDefault + "Designacao"
        Dim TAG_Entidade As XName = nsDefault + "Entidade"
        Dim TAG_Objectivos As XName = nsDefault + "Objectivos"
        Dim TAG_Duracao As XName = nsDefault + "Duracao"
        Dim TAG_AccoesFormacaoPD As XName = nsDefault + "AccoesFormacaoPD"
        Dim TAG_AFormPND As XName = nsDefault + "AFormPND"
        Dim TAG_AccoesFormacaoPND As XName = nsDefault + "AccoesFormacaoPND"

        If Docente Then
            Dim AccaoF As DTOAccaoFormacaoMISI

            For Each AccaoF In ServicoMisi.DaListaAccoesFormacao(IDEscola, "D", DataInicio, DataFim)
                TAG = New XElement(TAG_AFormPD)

                TAGIntermedia2 = New XElement(TAG_Designacao)
                TAGIntermedia2.Add(AccaoF.Designacao_Accao)
                TAG.Add(TAGIntermedia2)

                TAGIntermedia2 = New XElement(TAG_Entidade)
                TAGIntermedia2.Add(AccaoF.Entidade_Accao)
                TAG.Add(TAGIntermedia2)

                TAGIntermedia2 = New XElement(TAG_Objectivos)
                TAGIntermedia2.Add(AccaoF.Objectivos_Accao)
                TAG.Add(TAGIntermedia2)

                TAGIntermedia2 = New XElement(TAG_Duracao)
                TAGIntermedia2.Add(AccaoF.Duracao_Accao)
                TAG.Add(TAGIntermedia2)

                Lista.Add(TAG)

            Next

            TAGIntermedia2 = New XElement(TAG_AccoesFormacaoPD)
            TAGIntermedia2.Add(Lista)

            ' Returning here keeps the non-teacher branch from running, so the shared Lista only
            ' ever holds one kind of element.
            Return TAGIntermedia2

        End If

        Dim AccaoF2 As DTOAccaoFormacaoMISI

        For Each AccaoF2 In ServicoMisi.DaListaAccoesFormacao(IDEscola, "ND", DataInicio, DataFim)
            ' In this branch the roles are swapped relative to the branch above: TAGIntermedia2 is
            ' the action element and TAG is each of its children.
            TAGIntermedia2 = New XElement(TAG_AFormPND)

            TAG = New XElement(TAG_Designacao)
            TAG.Add(AccaoF2.Designacao_Accao)
            TAGIntermedia2.Add(TAG)

            TAG = New XElement(TAG_Entidade)
            TAG.Add(AccaoF2.Entidade_Accao)
            TAGIntermedia2.Add(TAG)

            TAG = New XElement(TAG_Objectivos)
            TAG.Add(AccaoF2.Objectivos_Accao)
            TAGIntermedia2.Add(TAG)

            TAG = New XElement(TAG_Duracao)
            TAG.Add(AccaoF2.Duracao_Accao)
            TAGIntermedia2.Add(TAG)

            Lista.Add(TAGIntermedia2)
        Next

        TAG = New XElement(TAG_AccoesFormacaoPND)
        TAG.Add(Lista)


        Return TAG

    End Function

    ''' <summary>
    ''' Lists the complementary curricular activities for the period as ACompCurr elements, each
    ''' with Designacao then Objectivos, wrapped in ActividadesCompCurr.
    ''' </summary>
    Private Function Actividades(ByVal IDEscola As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As XElement
        Dim TAG As XElement
        Dim TAGIntermedia As XElement
        Dim Lista As New List(Of XElement)

        Dim nsDefault As XNamespace = ""
        Dim TAG_ACompCurr As XName = nsDefault + "ACompCurr"
        Dim TAG_Designacao As XName = nsDefault + "Designacao"
        Dim TAG_Objectivos As XName = nsDefault + "Objectivos"
        Dim TAG_ActividadesCompCurr As XName = nsDefault + "ActividadesCompCurr"


        For Each ActividadesMISI As DTOActividadeCurricularMISI In ServicoMisi.DaListaActividadesCurriculares(IDEscola, DataInicio, DataFim)
            TAG = New XElement(TAG_ACompCurr)
            TAGIntermedia = New XElement(TAG_Designacao)
            TAGIntermedia.Add(ActividadesMISI.Designacao_Actividade)
            TAG.Add(TAGIntermedia)
            TAGIntermedia = New XElement(TAG_Objectivos)
            TAGIntermedia.Add(ActividadesMISI.Objectivos_Actividade)
            TAG.Add(TAGIntermedia)
            Lista.Add(TAG)
        Next

        TAG = New XElement(TAG_ActividadesCompCurr)
        TAG.Add(Lista)

        Return TAG

    End Function

    ''' <summary>
    ''' Encodes the canteen situation as one Cantina element: 0 for no canteen, 1 for the school's
    ''' own canteen, 2 for a concessioned one. The flags are tested in that order, so the first true
    ''' flag wins, and if none is set the function returns Nothing.
    ''' </summary>
    Private Function MapaApuramento(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal UtilizadorLOG As String) As XElement
        Dim objMapaApuramento As DTOMapaApuramentoMISI
        Dim TAG As XElement
        Dim TAGIntermedia As XElement
        Dim nsDefault As XNamespace = ""
        Dim TAG_Cantina As XName = nsDefault + "Cantina"
        Dim TAG_PrecoRefeicao As XName = nsDefault + "PrecoRefeicao"
        Dim TAG_NumRefeicoes As XName = nsDefault + "NumRefeicoes"
        Dim TAG_NumRefeicoesEscalaoA As XName = nsDefault + "NumRefeicoesEscalaoA"
        Dim TAG_NumRefeicoesEscalaoB As XName = nsDefault + "NumRefeicoesEscalaoB"


        objMapaApuramento = ServicoMisi.DaDadosMapaApuramento(IDEscola, AnoEconomico, UtilizadorLOG)
        TAG = Nothing

        If objMapaApuramento.NaoTem_Cantina Then
            TAGIntermedia = New XElement(TAG_Cantina)
            TAGIntermedia.Add("0")
            TAG = TAGIntermedia
        ElseIf objMapaApuramento.Cantina_Propria Then
            TAGIntermedia = New XElement(TAG_Cantina)
            TAGIntermedia.Add("1")
            TAG = TAGIntermedia
        ElseIf objMapaApuramento.Cantina_Concessionada Then
            TAGIntermedia = New XElement(TAG_Cantina)
            ' The price is formatted by ColocaZerosNasCasasDecimais before it becomes the
            ' attribute's text.
            TAGIntermedia.Add(New XAttribute(TAG_PrecoRefeicao, UtilXml.ColocaZerosNasCasasDecimais(objMapaApuramento.Preco_Refeicao)))
            TAGIntermedia.Add(New XAttribute(TAG_NumRefeicoes, objMapaApuramento.Numero_Alunos))
            TAGIntermedia.Add(New XAttribute(TAG_NumRefeicoesEscalaoA, objMapaApuramento.TotalRefeicoes_EscA))
            TAGIntermedia.Add(New XAttribute(TAG_NumRefeicoesEscalaoB, objMapaApuramento.TotalRefeicoes_EscB))
            TAGIntermedia.Add("2")
            TAG = TAGIntermedia
        End If


        Return TAG


    End Function

    ''' <summary>
    ''' Reports the number of classes covered in the school year as Basico, Secundario and
    ''' Recorrente children, all read from one DaTotalTurmasMISI call; all three are always written.
    ''' </summary>
    Private Function TurmasAbrangidas(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As XElement
        Dim objTotalTurmasMISI As DTOTotalTurmasMISI
        Dim TAG As XElement
        Dim TAGIntermedia As XElement

        Dim nsDefault As XNamespace = ""
        Dim TAG_TurmasAbrangidas As XName = nsDefault + "TurmasAbrangidas"
        Dim TAG_Basico As XName = nsDefault + "Basico"
        Dim TAG_Secundario As XName = nsDefault + "Secundario"
        Dim TAG_Recorrente As XName = nsDefault + "Recorrente"

        objTotalTurmasMISI = ServicoMisi.DaTotalTurmasMISI(IDEscola, AnoLectivo)

        TAG = New XElement(TAG_TurmasAbrangidas)

        TAGIntermedia = New XElement(TAG_Basico)
        TAGIntermedia.Add(objTotalTurmasMISI.Ensino_Basico)
        TAG.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_Secundario)
        TAGIntermedia.Add(objTotalTurmasMISI.Ensino_Secundario)
        TAG.Add(TAGIntermedia)

        TAGIntermedia = New XElement(TAG_Recorrente)
        TAGIntermedia.Add(objTotalTurmasMISI.Ensino_Recorrente)
        TAG.Add(TAGIntermedia)

        Return TAG

    End Function

End Module
