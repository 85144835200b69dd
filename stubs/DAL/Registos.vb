' STAND-IN records of the data layer (see BaseDados.vb): each loads the row with its Id from the
' table named after its class.

Namespace InovarProfissionalDAL.DAL

    Public Class Escola
        Inherits Registo
        Public EscolaPrivada, EscolaPrivadaHasValue, Fk_CodigoPostalHasValue As Boolean
        Public Fk_EscolaMISI, Fk_CodigoPostal As Integer
        Public Morada, Nif, Niss, NumCGA, Email, Telefone, Fax As String
        Public Nib As Object

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    Public Class EscolasPrivadoMISI
        Inherits Registo
        Public Designacao As String

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    Public Class EscolasMISI
        Inherits Registo
        Public Nome As String

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    Public Class Matricula
        Inherits Registo
        Public TrabalhadorEstudante, TrabalhadorEstudanteHasValue, AlunoComNEE, AlunoComNEEHasValue As Boolean
        Public TemComputador, TemComputadorHasValue, TemInternet, TemInternetHasValue As Boolean
        Public Despacho50_2005, EscalaoAbonoFamilia, Fk_ContratoME As Integer
        Public Despacho50_2005HasValue, EscalaoAbonoFamiliaHasValue As Boolean
        Public Capitacao_Desenvolvimento As Decimal
        Public Capitacao_DesenvolvimentoHasValue As Boolean
        Public Inicio_Cooperacao, Validade_Cooperacao As Date
        Public Inicio_CooperacaoHasValue, Validade_CooperacaoHasValue As Boolean
        Public EscalaoAse, EscalaoEIniciativas As String
        Public Encaminhamento_Cooperacao As Object

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    Public Class Turma
        Inherits Registo
        Public Fk_Ano As Integer

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    Public Class Curso
        Inherits Registo
        Public Cod_Me As Integer

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    ''' <summary>The course certificate, loaded by the column given.</summary>
    Public Class Habilitacao
        Inherits Registo
        Public DataCartaCurso As Date
        Public DataCartaCursoHasValue As Boolean

        Public Enum Columns
            Fk_Matricula
        End Enum

        Public Sub New(ByVal Coluna As Columns, ByVal Valor As Integer)
            MyBase.New(Coluna.ToString(), Valor)
        End Sub
    End Class

End Namespace

Namespace InovarDal.DALMISI

    Public Class T_Codigos_Postai
        Inherits InovarProfissionalDAL.DAL.Registo
        Public Codigo, CP3, Localidade As Object

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    Public Class Parentesco_Misi
        Inherits InovarProfissionalDAL.DAL.Registo
        Public CodPar As String

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

    Public Class Freguesias_Misi
        Inherits InovarProfissionalDAL.DAL.Registo
        Public CodFreg As String

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

End Namespace

Namespace InovarDal.DALIDENT

    Public Class IdentAluno
        Inherits InovarProfissionalDAL.DAL.Registo
        Public Id_Freguesia_Residencia, SubsidioEntidade As Integer
        Public Id_Freguesia_ResidenciaHasValue, SubsidioEntidadeHasValue As Boolean
        Public SubsidioNumero As String

        Public Sub New(ByVal Id As Integer)
            MyBase.New("Id", Id)
        End Sub
    End Class

End Namespace
