Imports System.IO
Imports InovarProfissionalDAL.DAL

' The data layer and the export module keep state of their own, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Points the data stand-in at a database written from the test's own XML.</summary>
Module Dados
    Sub Usa(ByVal Base As XElement)
        Dim Ficheiro As String = Path.GetTempFileName()
        Base.Save(Ficheiro)
        BaseDados.Caminho = Ficheiro
    End Sub
End Module
