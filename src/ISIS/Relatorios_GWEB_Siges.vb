' Defines the XML-serialized payload types, SOAP message wrappers and client proxy used to upload
' five kinds of binary data to a remote service over WCF. A caller passes an authentication token
' and an InputMessage subclass holding a byte array to one of the convenience methods on
' UploadSoapClient. That method wraps both in a request contract, with the token as a SOAP header
' and the input as the body, and sends it over the channel. It then unwraps the matching response
' contract and returns an OutputMessage subclass carrying a status and error text. Both base
' classes raise PropertyChanged on every property set.
Imports System.ServiceModel
Imports System.Xml
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace ISIS
    ''' <summary>
    ''' Abstract base for every request payload. The XmlInclude list names the five concrete
    ''' subclasses so XmlSerializer can write one held in a variable typed as InputMessage, tagging
    ''' it with xsi:type. A new subclass left off this list cannot be serialized through a
    ''' base-typed reference. All members are written in the urn:/schemas.edu.pt/misi/services
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    <XmlType(Namespace:="urn:/schemas.edu.pt/misi/services")> _
    <Serializable()> _
    <XmlInclude(GetType(ReqFuncionamentoInput))> _
    <XmlInclude(GetType(SaseInput))> _
    <XmlInclude(GetType(AlunosInput))> _
    <XmlInclude(GetType(PrivadasInput))> _
    <XmlInclude(GetType(ReqPessoalInput))> _
    Public MustInherit Class InputMessage
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Holds the payload bytes exactly as they were assigned, with no copy taken, so changing
        ''' the caller's array later also changes what gets serialized.
        ''' </summary>
        Private zipFileField() As Byte

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0, DataType:="base64Binary", IsNullable:=True)> _
        Public Property zipFile() As Byte()
            Get
                Return Me.zipFileField
            End Get
            Set(ByVal value As Byte())
                ' The field is stored before the notification is raised, so handlers that read
                ' zipFile see the new array. The event also fires when the same reference is
                ' assigned again, because there is no equality check.
                Me.zipFileField = value
                ' With DataType base64Binary and IsNullable set, a Nothing array is written as a
                ' nil element rather than being omitted.
                Me.RaisePropertyChanged("zipFile")
            End Set
        End Property

        ''' <summary>
        ''' Declared separately in each base class because InputMessage and OutputMessage do not
        ''' share a common ancestor.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that subclasses can raise notifications for their own properties. The
        ''' string passed in must match the property name exactly, since listeners compare by name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' When no handler is attached, RaiseEvent does nothing, so property sets made during
            ' deserialization cost nothing extra.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Abstract base for every reply from the service. Its XmlInclude list names the five response
    ''' subclasses, which lets the serializer read an xsi:type-tagged element where OutputMessage is
    ''' the declared type. The Order values 0 and 1 make status the first element and errorDetail
    ''' the second, and the reader expects them in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services"),
     XmlInclude(GetType(ReqFuncionamentoOutput)),
     XmlInclude(GetType(GerarFicheiroXML.ISIS.ReqPessoalOutput)),
     XmlInclude(GetType(GerarFicheiroXML.ISIS.SaseOutput)), _
     XmlInclude(GetType(AlunosOutput)), _
     XmlInclude(GetType(PrivadasOutput))> _
    Public MustInherit Class OutputMessage
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Upload outcome reported by the service, read from the first element of the reply.
        ''' </summary>
        Private statusField As UploadStatus

        ''' <summary>
        ''' Error text from the service. It stays Nothing when the reply has no errorDetail element.
        ''' </summary>
        Private errorDetailField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property status() As UploadStatus
            Get
                Return Me.statusField
            End Get
            Set(ByVal value As UploadStatus)
                Me.statusField = value
                ' Follows the same pattern as zipFile: the value is stored first, then the
                ' notification is raised on every set, even an unchanged one.
                Me.RaisePropertyChanged("status")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property errorDetail() As String
            Get
                Return Me.errorDetailField
            End Get
            Set(ByVal value As String)
                Me.errorDetailField = value
                Me.RaisePropertyChanged("errorDetail")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Has the same body as the raiser in InputMessage; a change to notification behaviour has
        ''' to be made in both classes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Adds no members to OutputMessage. It exists so that the funcionamento response has its own
    ''' type name, which the serializer matches through the XmlInclude list on OutputMessage.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class ReqFuncionamentoOutput
        Inherits OutputMessage

    End Class

    ''' <summary>
    ''' Empty response type. Where it is used, it is named by its full GerarFicheiroXML.ISIS path,
    ''' the same namespace this block declares.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class ReqPessoalOutput
        Inherits OutputMessage

    End Class

    ''' <summary>
    ''' Empty response type; status and errorDetail come from OutputMessage.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class AlunosOutput
        Inherits OutputMessage

    End Class

    ''' <summary>
    ''' Empty response type, returned by UploadSoapClient.SendSase.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class SaseOutput
        Inherits OutputMessage

    End Class

    ''' <summary>
    ''' Empty response type, returned by UploadSoapClient.SendPrivadas.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class PrivadasOutput
        Inherits OutputMessage

    End Class

    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class ReqFuncionamentoInput
        Inherits InputMessage

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class ReqPessoalInput
        Inherits InputMessage

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class AlunosInput
        Inherits InputMessage

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class SaseInput
        Inherits GerarFicheiroXML.ISIS.InputMessage

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
    Public Class PrivadasInput
        Inherits GerarFicheiroXML.ISIS.InputMessage

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendPrivadas", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendPrivadas

        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
        Public authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public privadas As GerarFicheiroXML.ISIS.PrivadasInput

        ''' <summary>
        ''' Used by UploadSoapClient.SendPrivadas, which fills both fields afterwards. Until then,
        ''' authenticationToken and privadas stay Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Fills the SOAP header token and the body payload in one step. Either argument may be
        ''' Nothing; a Nothing body is sent as a nil element because of IsNullable.
        ''' </summary>
        Public Sub New(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal privadas As GerarFicheiroXML.ISIS.PrivadasInput)
            MyBase.New()
            ' The token goes into a SOAP header, not the body, because the field carries
            ' MessageHeaderAttribute.
            Me.authenticationToken = authenticationToken
            Me.privadas = privadas
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendPrivadasResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendPrivadas1

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public sendPrivadasResult As GerarFicheiroXML.ISIS.PrivadasOutput

        ''' <summary>
        ''' Response wrapper whose element name is sendPrivadasResponse; WCF needs this
        ''' parameterless constructor to build the object while reading a reply.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Only sets the result. The client itself relies on deserialization, so this overload
        ''' matters mainly for building replies in code, such as in tests.
        ''' </summary>
        Public Sub New(ByVal sendPrivadasResult As GerarFicheiroXML.ISIS.PrivadasOutput)
            MyBase.New()
            Me.sendPrivadasResult = sendPrivadasResult
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendSase", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendSase

        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
        Public authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public sase As GerarFicheiroXML.ISIS.SaseInput

        ''' <summary>
        ''' Request wrapper for the sase operation. It starts empty and is filled by
        ''' UploadSoapClient.SendSase.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Same layout as sendPrivadas: the token goes in the header and sase forms the body under
        ''' the sendSase wrapper element.
        ''' </summary>
        Public Sub New(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal sase As GerarFicheiroXML.ISIS.SaseInput)
            MyBase.New()
            Me.authenticationToken = authenticationToken
            Me.sase = sase
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendSaseResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendSase1

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public sendSaseResult As GerarFicheiroXML.ISIS.SaseOutput

        ''' <summary>
        ''' Read side of the sase call; sendSaseResult is filled from the sendSaseResponse body.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal sendSaseResult As GerarFicheiroXML.ISIS.SaseOutput)
            MyBase.New()
            Me.sendSaseResult = sendSaseResult
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendAlunos", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendAlunos

        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
        Public authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public alunos As GerarFicheiroXML.ISIS.AlunosInput

        ''' <summary>
        ''' Request wrapper for alunos; both fields are Nothing until they are assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The alunos element is written as nil when Nothing is passed in, because IsNullable is
        ''' set.
        ''' </summary>
        Public Sub New(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal alunos As GerarFicheiroXML.ISIS.AlunosInput)
            MyBase.New()
            Me.authenticationToken = authenticationToken
            Me.alunos = alunos
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendAlunosResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendAlunos1

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public sendAlunosResult As GerarFicheiroXML.ISIS.AlunosOutput

        ''' <summary>
        ''' Response wrapper for alunos, constructed by WCF when the reply is read.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal sendAlunosResult As GerarFicheiroXML.ISIS.AlunosOutput)
            MyBase.New()
            Me.sendAlunosResult = sendAlunosResult
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqPessoal", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendReqPessoal

        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
        Public authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public reqPessoal As GerarFicheiroXML.ISIS.ReqPessoalInput

        ''' <summary>
        ''' Request wrapper for reqPessoal, filled in by UploadSoapClient.SendReqPessoal.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Token as header, reqPessoal as the single body member at Order 0 inside sendReqPessoal.
        ''' </summary>
        Public Sub New(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal reqPessoal As GerarFicheiroXML.ISIS.ReqPessoalInput)
            MyBase.New()
            Me.authenticationToken = authenticationToken
            Me.reqPessoal = reqPessoal
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqPessoalResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendReqPessoal1

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public sendReqPessoalResult As GerarFicheiroXML.ISIS.ReqPessoalOutput

        ''' <summary>
        ''' Response wrapper for reqPessoal, read from sendReqPessoalResponse.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal sendReqPessoalResult As GerarFicheiroXML.ISIS.ReqPessoalOutput)
            MyBase.New()
            Me.sendReqPessoalResult = sendReqPessoalResult
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqFuncionamento", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendReqFuncionamento

        '''<remarks/>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")> _
        Public authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public reqFuncionamento As GerarFicheiroXML.ISIS.ReqFuncionamentoInput

        ''' <summary>
        ''' Request wrapper for reqFuncionamento, filled in by
        ''' UploadSoapClient.SendReqFuncionamento.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Token as header, reqFuncionamento as the body under the sendReqFuncionamento wrapper.
        ''' </summary>
        Public Sub New(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal reqFuncionamento As GerarFicheiroXML.ISIS.ReqFuncionamentoInput)
            MyBase.New()
            Me.authenticationToken = authenticationToken
            Me.reqFuncionamento = reqFuncionamento
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqFuncionamentoResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)> _
    Public Class sendReqFuncionamento1

        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0), _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public sendReqFuncionamentoResult As GerarFicheiroXML.ISIS.ReqFuncionamentoOutput

        ''' <summary>
        ''' Response wrapper for reqFuncionamento, read from sendReqFuncionamentoResponse.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal sendReqFuncionamentoResult As GerarFicheiroXML.ISIS.ReqFuncionamentoOutput)
            MyBase.New()
            Me.sendReqFuncionamentoResult = sendReqFuncionamentoResult
        End Sub
    End Class

    ''' <summary>
    ''' WCF proxy for the UploadSoap contract. Each of the five operations has two overloads. One
    ''' takes the message contract, is hidden from IntelliSense by EditorBrowsable Advanced, and
    ''' passes straight to the channel. The other takes a token and a payload, builds the wrapper,
    ''' and returns only the unwrapped result. An instance owns a communication channel, which
    ''' should be closed, or aborted after a fault, once the caller is done.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class UploadSoapClient
        Inherits System.ServiceModel.ClientBase(Of UploadSoap)
        Implements UploadSoap

        ''' <summary>
        ''' Reads endpoint settings from configuration and expects exactly one endpoint to be
        ''' configured for the UploadSoap contract.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Selects a configured endpoint by its name attribute, which is useful when several
        ''' endpoints exist for the contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Uses the named configured endpoint but replaces its address with this string, which is
        ''' parsed as a URI.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Same as the previous constructor, but takes an EndpointAddress that was already built.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the client entirely in code, without reading any configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function SendPrivadas(ByVal request As GerarFicheiroXML.ISIS.sendPrivadas) As GerarFicheiroXML.ISIS.sendPrivadas1 Implements UploadSoap.SendPrivadas
            ' Sends over the channel, which is opened on first use. A SOAP fault or transport
            ' error is thrown as an exception rather than returned as a status.
            Return MyBase.Channel.SendPrivadas(request)
        End Function

        ''' <summary>
        ''' Convenience form for privadas. It fills a fresh sendPrivadas wrapper, sends it, and
        ''' returns the PrivadasOutput taken from the response wrapper.
        ''' </summary>
        Public Function SendPrivadas(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal privadas As GerarFicheiroXML.ISIS.PrivadasInput) As GerarFicheiroXML.ISIS.PrivadasOutput
            Dim inValue As GerarFicheiroXML.ISIS.sendPrivadas = New GerarFicheiroXML.ISIS.sendPrivadas()
            inValue.authenticationToken = authenticationToken
            inValue.privadas = privadas
            ' The call goes through the UploadSoap interface, so it reaches the message-contract
            ' overload above and both overloads share one send path.
            Dim retVal As GerarFicheiroXML.ISIS.sendPrivadas1 = CType(Me, UploadSoap).SendPrivadas(inValue)
            ' If the reply body is nil or empty, the result is Nothing and is returned as it is,
            ' so callers need to test it before reading status.
            Return retVal.sendPrivadasResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function SendSase(ByVal request As GerarFicheiroXML.ISIS.sendSase) As GerarFicheiroXML.ISIS.sendSase1 Implements UploadSoap.SendSase
            ' Passes the sase request contract unchanged to the channel.
            Return MyBase.Channel.SendSase(request)
        End Function

        ''' <summary>
        ''' Builds a sendSase wrapper from the token and SaseInput, then unwraps sendSaseResult from
        ''' the reply.
        ''' </summary>
        Public Function SendSase(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal sase As GerarFicheiroXML.ISIS.SaseInput) As GerarFicheiroXML.ISIS.SaseOutput
            Dim inValue As GerarFicheiroXML.ISIS.sendSase = New GerarFicheiroXML.ISIS.sendSase()
            inValue.authenticationToken = authenticationToken
            inValue.sase = sase
            ' Routed through the interface to the message-contract overload, the same way as the
            ' privadas call.
            Dim retVal As GerarFicheiroXML.ISIS.sendSase1 = CType(Me, UploadSoap).SendSase(inValue)
            Return retVal.sendSaseResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function SendAlunos(ByVal request As GerarFicheiroXML.ISIS.sendAlunos) As GerarFicheiroXML.ISIS.sendAlunos1 Implements UploadSoap.SendAlunos
            ' Passes the alunos request contract to the channel.
            Return MyBase.Channel.SendAlunos(request)
        End Function

        ''' <summary>
        ''' Convenience form for alunos, following the same wrap, send and unwrap sequence.
        ''' </summary>
        Public Function SendAlunos(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal alunos As GerarFicheiroXML.ISIS.AlunosInput) As GerarFicheiroXML.ISIS.AlunosOutput
            Dim inValue As GerarFicheiroXML.ISIS.sendAlunos = New GerarFicheiroXML.ISIS.sendAlunos()
            inValue.authenticationToken = authenticationToken
            inValue.alunos = alunos
            ' The response wrapper is only a carrier; its single field is what gets returned.
            Dim retVal As GerarFicheiroXML.ISIS.sendAlunos1 = CType(Me, UploadSoap).SendAlunos(inValue)
            Return retVal.sendAlunosResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function SendReqPessoal(ByVal request As GerarFicheiroXML.ISIS.sendReqPessoal) As GerarFicheiroXML.ISIS.sendReqPessoal1 Implements UploadSoap.SendReqPessoal
            ' Passes the reqPessoal request contract to the channel.
            Return MyBase.Channel.SendReqPessoal(request)
        End Function

        ''' <summary>
        ''' Convenience form for reqPessoal; it returns Nothing when the reply has no result
        ''' element.
        ''' </summary>
        Public Function SendReqPessoal(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal reqPessoal As GerarFicheiroXML.ISIS.ReqPessoalInput) As GerarFicheiroXML.ISIS.ReqPessoalOutput
            Dim inValue As GerarFicheiroXML.ISIS.sendReqPessoal = New GerarFicheiroXML.ISIS.sendReqPessoal()
            inValue.authenticationToken = authenticationToken
            inValue.reqPessoal = reqPessoal
            Dim retVal As GerarFicheiroXML.ISIS.sendReqPessoal1 = CType(Me, UploadSoap).SendReqPessoal(inValue)
            Return retVal.sendReqPessoalResult
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function SendReqFuncionamento(ByVal request As sendReqFuncionamento) As sendReqFuncionamento1 Implements UploadSoap.SendReqFuncionamento
            ' Passes the reqFuncionamento request contract to the channel. Its parameter types are
            ' written unqualified, but they resolve to the same types in this namespace.
            Return MyBase.Channel.SendReqFuncionamento(request)
        End Function

        ''' <summary>
        ''' Convenience form for reqFuncionamento, which completes the set of five upload
        ''' operations.
        ''' </summary>
        Public Function SendReqFuncionamento(ByVal authenticationToken As GerarFicheiroXML.ISIS.AuthenticationToken, ByVal reqFuncionamento As GerarFicheiroXML.ISIS.ReqFuncionamentoInput) As GerarFicheiroXML.ISIS.ReqFuncionamentoOutput
            Dim inValue As GerarFicheiroXML.ISIS.sendReqFuncionamento = New GerarFicheiroXML.ISIS.sendReqFuncionamento()
            inValue.authenticationToken = authenticationToken
            inValue.reqFuncionamento = reqFuncionamento
            Dim retVal As GerarFicheiroXML.ISIS.sendReqFuncionamento1 = CType(Me, UploadSoap).SendReqFuncionamento(inValue)
            Return retVal.sendReqFuncionamentoResult
        End Function
    End Class

End Namespace
