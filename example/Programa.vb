Imports System.IO
Imports GerarFicheiroXML

''' <summary>
''' Plays the calling program: exports the sample school with GeraFicheiro.Gerar and prints each
''' key of the answer with its list.
''' Usage: Exemplo (output folder) (web | envio | desktop) [NIF]
''' web: web version, file only; envio: web version with upload; desktop: desktop version.
''' NIF: the school's NIF to send, 501234567 by default; one with letters fails validation.
''' </summary>
Module Programa

    <STAThread>
    Sub Main(ByVal Args() As String)
        Dim Pasta As String = Path.GetFullPath(Args(0))
        Dim Modo As String = Args(1)
        Dim NIF As String = If(Args.Length > 2, Args(2), "501234567")
        Dim Esquemas As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schemas")
        Dim Resposta As Dictionary(Of Integer, List(Of String))

        Directory.CreateDirectory(Pasta)
        Resposta = GeraFicheiro.Gerar(1, "Colégio do Exemplo", Pasta, Path.Combine(Esquemas, "Estrutura.xsd"), Path.Combine(Esquemas, "TiposGlobais.xsd"),
                                      "EP_401234_2025.xml", "401234", NIF, 2025, "2025/2026", 2026, 1, #9/1/2025#, #8/31/2026#, 1,
                                      "Maria Silva", "secretaria@colegio-exemplo.pt", "213456789", "213456780", "GerarFicheiroXML 1.0", "2026-06-30",
                                      VersaoWeb:=Modo <> "desktop", SoGerarFicheiro:=Modo = "web")

        For Each Item As KeyValuePair(Of Integer, List(Of String)) In Resposta
            Console.WriteLine(Item.Key & ": [" & String.Join(", ", Item.Value) & "]")
        Next
    End Sub

End Module
