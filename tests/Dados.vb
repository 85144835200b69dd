Imports System.IO
Imports InovarProfissionalDAL.DAL

' The data layer and the export module keep state of their own, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The test's database, its output folder, and the export as the example calls it.</summary>
Module Dados

    ''' <summary>Points the data stand-in at a database written from the test's own XML.</summary>
    Sub Usa(ByVal Base As XElement)
        Dim Ficheiro As String = Path.GetTempFileName()
        Base.Save(Ficheiro)
        BaseDados.Caminho = Ficheiro
    End Sub

    ''' <summary>The example's sample database, to use as it is or changed.</summary>
    Function Exemplo() As XElement
        Return XElement.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dados.xml"))
    End Function

    Function PastaNova() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>The XML inside an exported zip, opened with the export's password.</summary>
    Function LeZip(ByVal Ficheiro As String) As XElement
        Dim Destino As String = PastaNova()
        Zip.DeCompress(Ficheiro, Destino, "<PASSWORD>")
        Return XElement.Load(Path.Combine(Destino, "EP_401234_2025.xml"))
    End Function

    Function Exporta(ByVal Pasta As String, ByVal VersaoWeb As Boolean, ByVal SoGerarFicheiro As Boolean) As Dictionary(Of Integer, List(Of String))
        Dim Esquemas As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schemas")
        Return GeraFicheiro.Gerar(1, "Colégio do Exemplo", Pasta, Path.Combine(Esquemas, "Estrutura.xsd"), Path.Combine(Esquemas, "TiposGlobais.xsd"),
                                  "EP_401234_2025.xml", "401234", "501234567", 2025, "2025/2026", 2026, 1, #9/1/2025#, #8/31/2026#, 1,
                                  "Maria Silva", "secretaria@colegio-exemplo.pt", "213456789", "213456780", "GerarFicheiroXML 1.0", "2026-06-30",
                                  VersaoWeb, SoGerarFicheiro)
    End Function

End Module
