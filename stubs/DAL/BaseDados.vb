' STAND-IN for the school program's data layer, which can't be had here. It holds only the
' classes and members that the library calls, in the namespaces that it imports. Its database is
' a DataSet XML file: each table is named after the class that reads it (records by their Id,
' DTO lists by their filter columns) and each column after the member that it fills.

Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace InovarProfissionalDAL.DAL

    ''' <summary>
    ''' The database file: appSettings "BaseDadosDAL" of the calling program (relative to its
    ''' folder), or a path set here. The file is read again whenever the path or the file changes.
    ''' </summary>
    Public Module BaseDados
        Public Caminho As String = ConfigurationManager.AppSettings("BaseDadosDAL")
        Private Dados As DataSet
        Private Lido As String

        Private Function Abre() As DataSet
            Dim Ficheiro As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Caminho)
            Dim Chave As String = Ficheiro & "|" & File.GetLastWriteTimeUtc(Ficheiro).Ticks
            If Chave <> Lido Then
                Dados = New DataSet
                Dados.ReadXml(Ficheiro)
                Lido = Chave
            End If
            Return Dados
        End Function

        ''' <summary>The rows of the table; none when the file has no such table.</summary>
        Public Function Linhas(ByVal Tabela As String) As IEnumerable(Of DataRow)
            Dim Base As DataSet = Abre()
            If Not Base.Tables.Contains(Tabela) Then Return New DataRow() {}
            Return Base.Tables(Tabela).Rows.Cast(Of DataRow)()
        End Function

        ''' <summary>The rows of the table whose column holds the value.</summary>
        Public Function Linhas(ByVal Tabela As String, ByVal Coluna As String, ByVal Valor As Object) As IEnumerable(Of DataRow)
            Return Linhas(Tabela).Where(Function(L) Texto(L, Coluna) = CStr(Valor))
        End Function

        ''' <summary>The row with that Id, or Nothing.</summary>
        Public Function Linha(ByVal Tabela As String, ByVal Id As Object) As DataRow
            Return Linhas(Tabela, "Id", Id).FirstOrDefault()
        End Function

        ''' <summary>The column's text: "" when there is no row, no such column or no value.</summary>
        Public Function Texto(ByVal Linha As DataRow, ByVal Coluna As String) As String
            If Linha Is Nothing OrElse Not Linha.Table.Columns.Contains(Coluna) OrElse Linha.IsNull(Coluna) Then Return ""
            Return CStr(Linha(Coluna))
        End Function

        ''' <summary>A date written as yyyy-MM-dd; an empty text is the earliest date.</summary>
        Public Function Data(ByVal Valor As String) As Date
            If Valor = "" Then Return Date.MinValue
            Return Date.Parse(Valor, CultureInfo.InvariantCulture)
        End Function

        Public Function Inteiro(ByVal Valor As String) As Integer
            If Valor = "" Then Return 0
            Return CInt(Valor)
        End Function

        ''' <summary>One object a row, filled by Preenche.</summary>
        Public Function Carrega(Of T As New)(ByVal Linhas As IEnumerable(Of DataRow)) As List(Of T)
            Dim Lista As New List(Of T)
            For Each L As DataRow In Linhas
                Dim Objecto As New T
                Preenche(Objecto, L)
                Lista.Add(Objecto)
            Next
            Return Lista
        End Function

        ''' <summary>
        ''' Fills the public fields from the columns of the same name. A field of type Object takes
        ''' the raw value, DBNull.Value where there is none; a field NameHasValue tells whether Name
        ''' had a value; a String with no value is "", other types keep their default.
        ''' </summary>
        Public Sub Preenche(ByVal Objecto As Object, ByVal Linha As DataRow)
            For Each Campo As FieldInfo In Objecto.GetType().GetFields()
                If Campo.Name.EndsWith("HasValue") Then Continue For
                Dim Valor As Object = DBNull.Value
                If Linha IsNot Nothing AndAlso Linha.Table.Columns.Contains(Campo.Name) Then Valor = Linha(Campo.Name)
                If Campo.FieldType IsNot GetType(Object) AndAlso Campo.FieldType IsNot GetType(String) AndAlso "".Equals(Valor) Then Valor = DBNull.Value
                Dim Tem As FieldInfo = Objecto.GetType().GetField(Campo.Name & "HasValue")
                If Tem IsNot Nothing Then Tem.SetValue(Objecto, Valor IsNot DBNull.Value)
                If Campo.FieldType Is GetType(Object) Then
                    Campo.SetValue(Objecto, Valor)
                ElseIf Valor IsNot DBNull.Value Then
                    Campo.SetValue(Objecto, Convert.ChangeType(Valor, Campo.FieldType, CultureInfo.InvariantCulture))
                ElseIf Campo.FieldType Is GetType(String) Then
                    Campo.SetValue(Objecto, "")
                End If
            Next
        End Sub
    End Module

    ''' <summary>A record of the table named after its class, loaded by Id or by another column.</summary>
    Public MustInherit Class Registo
        Protected Sub New(ByVal Coluna As String, ByVal Valor As Object)
            Preenche(Me, Linhas(Me.GetType().Name, Coluna, Valor).FirstOrDefault())
        End Sub
    End Class

End Namespace
