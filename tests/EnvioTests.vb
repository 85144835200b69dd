Imports System.IO
Imports MisiServer

''' <summary>Each test starts the upload stand-in at the endpoint address of the tests' config.</summary>
Public Class EnvioTests

    ''' <summary>
    ''' Starts an upload server that stores what it receives in Pasta and checks the sender against
    ''' Utilizador. Each test stops it with Para in a Finally block, so a failed assertion does not
    ''' leave it running into the next test.
    ''' </summary>
    Private Shared Function Inicia(ByVal Pasta As String, ByVal Utilizador As String) As ServicoUpload
        ' The address comes from the SOAP client's configured endpoint, so the server listens
        ' where the export will send.
        Dim Servico As New ServicoUpload(New ISIS.UploadSoapClient().Endpoint.Address.Uri.ToString(), Pasta, Utilizador)
        Servico.Inicia()
        Return Servico
    End Function

    <Fact>
    Public Sub EnviaOZipAoMisi()
        Dim Recebidos As String = PastaNova()
        Dim Servico As ServicoUpload = Inicia(Recebidos, "<USER_ID>")
        ' The database is set after the server starts, and the export's last argument is False, so
        ' it goes on to upload the zip.
        Dados.Usa(Dados.Exemplo())
        Try
            Dim Resposta = Dados.Exporta(PastaNova(), True, False)

            ' A successful upload gives only key 1, with no messages, and the received file is a
            ' zip that LeZip can open.
            Assert.Equal({1}, Resposta.Keys)
            Assert.Empty(Resposta(1))
            Assert.Equal("Colégio do Exemplo", LeZip(Directory.GetFiles(Recebidos).Single()).Descendants("NomeEscola").Single().Value)
        Finally
            Servico.Para()
        End Try
    End Sub

    <Fact>
    Public Sub UtilizadorRecusadoDevolveOErro()
        Dim Recebidos As String = PastaNova()
        Dim Servico As ServicoUpload = Inicia(Recebidos, "outro")
        Dados.Usa(Dados.Exemplo())
        Try
            Dim Resposta = Dados.Exporta(PastaNova(), True, False)

            ' When the server's user differs from the one the export sends, the server's error
            ' text comes back under key 3 and nothing is stored.
            Assert.Equal({"Utilizador não autenticado"}, Resposta(3))
            Assert.Empty(Directory.GetFiles(Recebidos))
        Finally
            Servico.Para()
        End Try
    End Sub

    <Fact>
    Public Sub SendAlunosEGuardadoComSucesso()
        Dim Recebidos As String = PastaNova()
        Dim Servico As ServicoUpload = Inicia(Recebidos, "escola")
        Dim Pasta As String = PastaNova()
        File.WriteAllText(Path.Combine(Pasta, "alunos.xml"), "<Alunos/>")
        Zip.Compress(Pasta, "alunos.xml", "alunos.zip", "")
        Try
            ' Calls SendAlunos directly through the SOAP client, without the export, using a
            ' userID that matches the server's.
            Dim Resposta As ISIS.AlunosOutput = New ISIS.UploadSoapClient().SendAlunos(New ISIS.AuthenticationToken With {.userID = "escola", .passwordHash = "x"},
                                                                                       New ISIS.AlunosInput With {.zipFile = File.ReadAllBytes(Path.Combine(Pasta, "alunos.zip"))})

            Assert.Equal(ISIS.UploadStatus.Success, Resposta.status)
            Assert.Null(Resposta.errorDetail)
            ' Stored files take a sendAlunos_ prefix.
            Assert.StartsWith("sendAlunos_", Path.GetFileName(Directory.GetFiles(Recebidos).Single()))
        Finally
            Servico.Para()
        End Try
    End Sub

End Class
