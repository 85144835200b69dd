' STAND-IN for the MISI upload service, which can't be had here: a small SOAP 1.1 server on
' HttpListener for the five operations of contract ISIS.UploadSoap. It refuses a request whose
' authenticationToken header is missing or names another user, and one whose zipFile is not a
' readable zip with at least one entry; it stores the others in its folder and answers Success.
' Usage: MisiServer (url, e.g. http://localhost:8732/misi/) (folder) (accepted userID)

Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Threading

Module Programa
    Sub Main(ByVal Args() As String)
        Dim Servico As New ServicoUpload(Args(0), Args(1), Args(2))
        Servico.Inicia()
        Console.WriteLine("MisiServer em " & Args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module

Public Class ServicoUpload
    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Misi As XNamespace = "urn:/schemas.edu.pt/misi/services"
    Private ReadOnly Escuta As New HttpListener
    Private ReadOnly Pasta, Utilizador As String

    Public Sub New(ByVal Url As String, ByVal Pasta As String, ByVal Utilizador As String)
        Escuta.Prefixes.Add(Url)
        Me.Pasta = Directory.CreateDirectory(Pasta).FullName
        Me.Utilizador = Utilizador
    End Sub

    Public Sub Inicia()
        Escuta.Start()
        Dim Ciclo As New Thread(AddressOf Atende) With {.IsBackground = True}
        Ciclo.Start()
    End Sub

    Public Sub Para()
        Escuta.Close()
    End Sub

    Private Sub Atende()
        While True
            Dim Contexto As HttpListenerContext
            Try
                Contexto = Escuta.GetContext()
            Catch ex As Exception
                Return
            End Try
            Dim Corpo As XElement = XDocument.Load(Contexto.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
            Dim Operacao As String = Corpo.Name.LocalName
            Dim Erro As String = Recebe(Corpo)
            Console.WriteLine(Operacao & ": " & If(Erro, "Success"))

            Dim Resultado As New XElement(Misi + (Operacao & "Result"), New XElement(Misi + "status", If(Erro Is Nothing, "Success", "Error")))
            If Erro IsNot Nothing Then Resultado.Add(New XElement(Misi + "errorDetail", Erro))
            Dim Resposta As New XElement(Soap + "Envelope", New XElement(Soap + "Body", New XElement(Misi + (Operacao & "Response"), Resultado)))
            Contexto.Response.ContentType = "text/xml; charset=utf-8"
            Resposta.Save(Contexto.Response.OutputStream)
            Contexto.Response.Close()
        End While
    End Sub

    ''' <summary>Checks and stores one upload; the refusal's reason, or Nothing when stored.</summary>
    Private Function Recebe(ByVal Corpo As XElement) As String
        Dim Token As XElement = Corpo.Parent.Parent.Element(Soap + "Header")?.Element(Misi + "authenticationToken")
        If Token Is Nothing OrElse CStr(Token.Element(Misi + "userID")) <> Utilizador Then Return "Utilizador não autenticado"
        Dim Zip As Byte()
        Try
            Zip = Convert.FromBase64String(Corpo.Elements().First().Element(Misi + "zipFile").Value)
            Using Arquivo As New ZipArchive(New MemoryStream(Zip))
                If Arquivo.Entries.Count = 0 Then Return "O ficheiro zip está vazio"
            End Using
        Catch ex As Exception
            Return "O ficheiro enviado não é um zip válido"
        End Try
        File.WriteAllBytes(Path.Combine(Pasta, Corpo.Name.LocalName & "_" & Date.Now.ToString("yyyyMMddHHmmssfff") & ".zip"), Zip)
        Return Nothing
    End Function
End Class
