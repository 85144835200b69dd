Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Exercises the export that only writes the file, against the sample database. It covers the
''' written zip, an empty student list, schema validation errors, and unpacking a zip whose entries
''' point outside its folder.
''' </summary>
Public Class GerarTests

    <Fact>
    Public Sub ExportaOZipComOXmlDosAlunos()
        Dim Pasta As String = PastaNova()
        Dados.Usa(Dados.Exemplo())

        ' The last argument is True, so nothing is uploaded and the result holds only key 2 with
        ' the zip path.
        Dim Resposta = Dados.Exporta(Pasta, True, True)

        Assert.Equal({2}, Resposta.Keys)
        Assert.Equal(Pasta & "\EP_401234_2025.zip", Resposta(2).Single())
        ' Only the zip stays in the folder; the XML it was built from is not left beside it.
        Assert.False(File.Exists(Path.Combine(Pasta, "EP_401234_2025.xml")))
        Dim Nomes = LeZip(Resposta(2)(0)).Descendants("Nome").Select(Function(N) N.Value)
        ' Student names come out in the sample database's order.
        Assert.Equal({"Ana Sousa", "Bruno Lima", "Carla Mendes"}, Nomes)
    End Sub

    <Fact>
    Public Sub SemAlunosNaoEscreveNada()
        Dim Pasta As String = PastaNova()
        Dim Base As XElement = Dados.Exemplo()
        ' Removing every DTODadosAlunoMISI row leaves nothing to export. The export then reports
        ' under key 3 and writes no file.
        Base.Elements("DTODadosAlunoMISI").Remove()
        Dados.Usa(Base)

        Dim Resposta = Dados.Exporta(Pasta, True, True)

        Assert.Equal({3}, Resposta.Keys)
        Assert.Equal({"Não existem Alunos para exportar"}, Resposta(3))
        Assert.Empty(Directory.GetFiles(Pasta))
    End Sub

    <Fact>
    Public Sub DadosForaDoEsquemaDevolvemOsErrosComOExcerto()
        Dim Pasta As String = PastaNova()
        Dim Base As XElement = Dados.Exemplo()
        ' A letter inside the NIF breaks its schema type, so validation fails.
        Base.Element("Escola").SetElementValue("Nif", "50A234567")
        Dados.Usa(Base)

        Dim Resposta = Dados.Exporta(Pasta, True, True)

        Assert.Equal({"Falhou a Validação do Ficheiro XML"}, Resposta(3))
        Assert.NotEmpty(Resposta(4))
        ' Key 4 holds the validation messages and key 5 one excerpt per message, paired by index.
        Assert.Equal(Resposta(4).Count, Resposta(5).Count)
        ' In each excerpt the offending line is wrapped in "## " and " ##", and here exactly one
        ' line is marked.
        Dim Marcadas = Resposta(5)(0).Split({vbCrLf}, StringSplitOptions.None).Where(Function(L) L.StartsWith("## ") AndAlso L.EndsWith(" ##"))
        Assert.Contains("<NIF>50A234567</NIF>", Marcadas.Single())
        ' The excerpt also carries the surrounding lines, here including the entity's Designacao.
        Assert.Contains("<Designacao>Associação Educativa do Exemplo</Designacao>", Resposta(5)(0))
        Assert.Empty(Directory.GetFiles(Pasta))
    End Sub

    <Fact>
    Public Sub DeCompressSaltaEntradasForaDaPasta()
        Dim Pasta As String = PastaNova()
        Dim Destino As String = Path.Combine(Pasta, "destino")
        Dim Ficheiro As String = Path.Combine(Pasta, "teste.zip")
        Using Saida As New ZipOutputStream(File.Create(Ficheiro))
            ' The second entry's name climbs one level, so a plain unpack would place it in Pasta,
            ' beside destino.
            For Each Nome As String In {"dentro.txt", "../fora.txt"}
                Saida.PutNextEntry(New ZipEntry(Nome))
                Saida.Write({65}, 0, 1)
            Next
        End Using

        ' Called without a password; the inside entry is still written under the destination.
        Zip.DeCompress(Ficheiro, Destino)

        Assert.True(File.Exists(Path.Combine(Destino, "dentro.txt")))
        ' The entry that points outside must be skipped, not written to the parent folder.
        Assert.False(File.Exists(Path.Combine(Pasta, "fora.txt")))
    End Sub

End Class
