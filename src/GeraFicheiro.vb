' Builds a school's export XML from school and student data and saves it under Caminho. It then
' checks the file against two XSD files, zips it, and either returns the zip path or uploads the
' zip to the MISI SOAP service. Gerar drives these steps. ValidaXSDVersao2 and its event handler
' ValidacaoXSD share the module fields Reader and CaminhoXML, so CaminhoXML must be set and the
' file saved before validation starts. Results come back as a dictionary keyed by outcome code,
' whose value holds messages or a path.
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema

Public Module GeraFicheiro

#Region "Declarações Globais"
    ''' <summary>
    ''' Assigned by ValidaXSDVersao2 and read by ValidacaoXSD to get the line number of each error;
    ''' Gerar closes it once validation ends.
    ''' </summary>
    Dim Reader As XmlTextReader
    ''' <summary>
    ''' Path of the saved XML; ValidacaoXSD re-reads this file to quote the lines around each error.
    ''' </summary>
    Dim CaminhoXML As String
    ''' <summary>
    ''' Parallel to ListaErrosComXml: each validation event adds one message here and one excerpt
    ''' there, so index i of both lists describes the same error.
    ''' </summary>
    Dim ListaErros As New List(Of String)
    Dim ListaErrosComXml As New List(Of String)

#End Region

    ''' <summary>
    ''' Key 1 holds an empty list after a successful upload, and key 2 holds the zip path when the
    ''' file is only saved. Key 3 holds one failure message. On the web path a validation failure
    ''' adds keys 4 and 5 (messages and excerpts) as well as 3. Each return path adds a given key
    ''' only once, so Dictionary.Add never collides.
    ''' </summary>
    Function Gerar(ByVal IDEscola As Integer, ByVal NomeEscolaImpressao As String, ByVal Caminho As String, ByVal FichStruct As String, _
            ByVal FichGlobalTypes As String, ByVal NomeFicheiro As String, ByVal CodigoEscola As String, ByVal NIF As String, ByVal AnoLectivoInteiro As Integer, _
            ByVal AnoLectivoTexto As String, ByVal AnoEconomico As Integer, ByVal Momento As Integer, _
            ByVal DataInicioAnoLectivo As Date, ByVal DataFimAnoLectivo As Date, ByVal Tipo As Integer, ByVal NomeResp As String, ByVal EmailResp As String, _
            ByVal TelefResp As String, ByVal FaxResp As String, ByVal Software As String, ByVal DataMaxima As String, ByVal VersaoWeb As Boolean, _
            Optional ByVal SoGerarFicheiro As Boolean = False) As Dictionary(Of Integer, List(Of String))

        '1 - OK | 2 - Guardar Ficheiro | 3 - Erros


        Dim CaminhoZip As String
        Dim Retorno As New Dictionary(Of Integer, List(Of String))
        Dim Documento As XDocument
        Dim Extracao, Caracterizacao, ContratoAssociacao As XElement
        Dim DadosDosAlunos As List(Of XElement)
        Dim ListaTmp As New List(Of String)
        ' Reset on every call so errors from an earlier export do not leak into this one's report.
        ListaErros = New List(Of String)
        ListaErrosComXml = New List(Of String)

        'Cria Nó Extração
        Extracao = EscolaPrivada.Extracao(Date.Now.Date, NomeResp, EmailResp, TelefResp, FaxResp, Software)

        'Cria Nó Caracterização
        Caracterizacao = EscolaPrivada.Caracterizacao(IDEscola)

        'Cria Nó ALuno(s)
        DadosDosAlunos = Aluno.DadosAlunos(IDEscola, AnoLectivoInteiro, Momento, DataInicioAnoLectivo, DataFimAnoLectivo, DataMaxima)

        ' A Nothing list and an empty list give the same key-3 message, and both return before the
        ' contract node is built or anything is written to disk.
        If DadosDosAlunos Is Nothing Then
            ListaTmp.Add("Não existem Alunos para exportar")
            Retorno.Add(3, ListaTmp)
            Return Retorno
        ElseIf DadosDosAlunos.Count = 0 Then
            ListaTmp.Add("Não existem Alunos para exportar")
            Retorno.Add(3, ListaTmp)
            Return Retorno
        End If

        'Cria Nó Contrato de Associação
        ContratoAssociacao = EscolaPrivada.ContratoAssociacao(IDEscola, AnoEconomico, AnoLectivoInteiro, DataInicioAnoLectivo, DataFimAnoLectivo)

        'Gera Ficheiro
        Documento = New XDocument(New XDeclaration("1.0", "ISO-8859-1", "yes"), EscolaPrivada.Root(CodigoEscola, NIF, AnoEconomico, AnoLectivoTexto, CStr(Momento), CStr(Tipo), Extracao, Caracterizacao, DadosDosAlunos, ContratoAssociacao))
        ' Set before validation because the validation handler re-reads the file through this
        ' path.
        CaminhoXML = Caminho & "\" & NomeFicheiro
        Documento.Save(CaminhoXML)

        ' Reader is opened inside ValidaXSDVersao2; closing it in Finally releases the XML file
        ' even if validation throws, so the deletes below can succeed.
        Try
            ValidaXSDVersao2(CaminhoXML, FichStruct, FichGlobalTypes)
        Finally
            Reader.Close()
        End Try

        ' Any validation error stops the export before zipping. The desktop build shows the errors
        ' in a dialog, while the web build returns them under keys 4 and 5. In both cases the XML
        ' is deleted and key 3 is returned.
        If ListaErros.Count <> 0 Then
            If Not VersaoWeb Then
                Dim ErrosXML As New frmErrosXML

                ErrosXML.ListaErros = ListaErros
                ErrosXML.ListaErrosXML = ListaErrosComXml
                ErrosXML.NomeEscola = NomeEscolaImpressao
                ErrosXML.ShowDialog()
            Else
                Retorno.Add(4, ListaErros)
                Retorno.Add(5, ListaErrosComXml)
            End If
       
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try

            ListaTmp.Add("Falhou a Validação do Ficheiro XML")
            Retorno.Add(3, ListaTmp)
            Return Retorno
        End If

        ' Replace changes every lowercase "xml" in the name, e.g. "dados.xml" becomes "dados.zip";
        ' the same derived name goes to Compress, so CaminhoZip points at the archive it writes.
        CaminhoZip = Caminho & "\" & Replace(NomeFicheiro, "xml", "zip")

        If Not Zip.Compress(Caminho:=Caminho, NomeFicheiro:=NomeFicheiro, NomeZip:=Replace(NomeFicheiro, "xml", "zip"), Password:="<PASSWORD>") Then
            File.Delete(CaminhoXML)

            ListaTmp.Add("Erro ao Compactar o Ficheiro")
            Retorno.Add(3, ListaTmp)
            Return Retorno
        End If

        ' Web callers that only want the file get the zip path under key 2; otherwise the web path
        ' goes straight on to the upload with no prompt.
        If VersaoWeb Then
            If SoGerarFicheiro Then
                Try
                    File.Delete(CaminhoXML)
                Catch ex As Exception

                End Try

                ListaTmp.Add(CaminhoZip)
                Retorno.Add(2, ListaTmp)
                Return Retorno
            End If
        Else
            ' On the desktop the user decides; answering No keeps only the zip on disk and returns
            ' its path under key 2.
            If MsgBox("Enviar Ficheiro para o MISI", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                File.Delete(CaminhoXML)

                ListaTmp.Add(CaminhoZip)
                Retorno.Add(2, ListaTmp)
                Return Retorno
            End If
        End If

        Dim Resultado() As String

        ' EnviaFicheiro answers "true#" or "false#message". Splitting on "#" puts the flag in
        ' element 0 and a failure message in element 1. A message containing "#" is therefore kept
        ' only up to its first "#".
        Resultado = Split(EnviaFicheiro(CaminhoZip), "#")

        ' The XML is deleted on both outcomes so only the zip stays on disk; success returns key 1
        ' with an empty list.
        If CBool(Resultado(0)) = True Then
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try

            Retorno.Add(1, ListaTmp)
            Return Retorno
        Else
            Try
                File.Delete(CaminhoXML)
            Catch ex As Exception

            End Try

            ListaTmp.Add(Resultado(1))
            Retorno.Add(3, ListaTmp)
            Return Retorno
        End If
    End Function

    ''' <summary>
    ''' Reads the whole zip into bytes, sends it with the fixed credentials through the SOAP client,
    ''' and reduces the reply to a "flag#message" string; a Nothing errorDetail counts as success.
    ''' </summary>
    Private Function EnviaFicheiro(ByVal Caminho As String) As String
        Dim Utili As ISIS.AuthenticationToken
        Dim Dados As ISIS.PrivadasInput
        Dim Envio As ISIS.sendPrivadas
        Dim Cliente As ISIS.UploadSoapClient
        Dim Retorno As String
        Dim Output As ISIS.sendPrivadas1
        Dim ErroMsg As String

        Utili = New ISIS.AuthenticationToken
        Utili.userID = "<USER_ID>"
        Utili.passwordHash = "<PASSWORD>"

        Dados = New ISIS.PrivadasInput
        Dados.zipFile = My.Computer.FileSystem.ReadAllBytes(Caminho)

        Envio = New ISIS.sendPrivadas(Utili, Dados)

        Cliente = New ISIS.UploadSoapClient
        Output = Cliente.SendPrivadas(Envio)

        ErroMsg = Output.sendPrivadasResult.errorDetail

        If ErroMsg Is Nothing Then

            Retorno = "true#"

        Else

            Retorno = "false#" & ErroMsg

        End If

        Return Retorno
    End Function

    ''' <summary>
    ''' Handles every validation event raised while the schemas load and while the document is read.
    ''' It stores the message and an excerpt of the saved XML, running from up to 30 lines before
    ''' the reported line to 10 lines after it, with the reported line wrapped in "##".
    ''' </summary>
    Private Sub ValidacaoXSD(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Dim Linha As Integer
        Dim LinhaInicio As Integer
        Dim TextoXML() As String
        Dim TMP As String

        ListaErros.Add(e.Message)

        Linha = Reader.LineNumber
        LinhaInicio = 0

        If Linha - 30 >= 0 Then
            LinhaInicio = Linha - 30
        End If

        ' Read with the encoding named in the XML declaration so the split lines match the lines
        ' the reader counted.
        TextoXML = File.ReadAllLines(CaminhoXML, System.Text.Encoding.GetEncoding("ISO-8859-1"))

        TMP = ""

        For i As Integer = LinhaInicio To (Linha + 10)
            ' Indices past the end of the file throw and are skipped, so near the end of the file
            ' the excerpt is just shorter.
            Try
                If i + 1 = Linha Then
                    TMP &= "## " & TextoXML(i) & " ##" & vbCrLf
                Else
                    TMP &= TextoXML(i) & vbCrLf
                End If
            Catch ex As Exception

            End Try
        Next

        ListaErrosComXml.Add(TMP)
    End Sub

    ''' <summary>
    ''' Loads the structure schema and the global types schema into one schema set, then reads the
    ''' whole document through a validating reader. With a handler attached, schema errors reach
    ''' ValidacaoXSD as events instead of stopping the read.
    ''' </summary>
    Private Function ValidaXSDVersao2(ByVal XMLPath As String, ByVal FichStruct As String, ByVal FichGlobalTypes As String) As Boolean
        'http://stackoverflow.com/questions/782118/xml-schema-validation-specify-two-xsd-files
        Reader = New XmlTextReader(XMLPath)
        Dim validatingReader As XmlReader
        Dim settings As XmlReaderSettings
        Dim Extrato As New StreamReader(FichStruct)
        Dim [Global] As New StreamReader(FichGlobalTypes)
        Dim myschemaExtrato As XmlSchema
        Dim myschemaGlobal As XmlSchema

        Try
            myschemaExtrato = XmlSchema.Read(Extrato, New ValidationEventHandler(AddressOf ValidacaoXSD))
            myschemaGlobal = XmlSchema.Read([Global], New ValidationEventHandler(AddressOf ValidacaoXSD))
        Finally
            Extrato.Close()
            [Global].Close()
        End Try

        settings = New XmlReaderSettings
        settings.ValidationType = ValidationType.Schema
        settings.Schemas.Add(myschemaExtrato)
        settings.Schemas.Add(myschemaGlobal)
        AddHandler settings.ValidationEventHandler, New ValidationEventHandler(AddressOf ValidacaoXSD)

        validatingReader = XmlReader.Create(Reader, settings)
        ' Reading through to the end is what makes every node get validated.
        While (validatingReader.Read())
            'Loop---Not doing anything with the elements here.
        End While

    End Function

End Module
