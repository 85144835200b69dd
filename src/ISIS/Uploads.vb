' A SOAP contract for an upload service, serialized with XmlSerializer rather than WCF's default
' serializer. Each of its five operations takes one request wrapper and returns the matching
' wrapper whose name ends in 1. Every operation registers InputMessage and OutputMessage as known
' types. The UploadStatus enum is serialized into the same XML namespace as the contract.
Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization

Namespace ISIS
    
    ''' <summary>
    ''' Namespace sets the XML namespace of the contract's messages. A client endpoint in
    ''' configuration selects this contract by the name ISIS.UploadSoap rather than by the
    ''' interface's full type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="urn:/schemas.edu.pt/misi/services", ConfigurationName:="ISIS.UploadSoap")>  _
    Public Interface UploadSoap
        
        ''' <summary>
        ''' The Action header routes the call: each action is the contract namespace followed by the
        ''' operation name. ReplyAction "*" leaves the reply's action unconstrained. The known types
        ''' let XmlSerializer handle InputMessage and OutputMessage where they appear in the
        ''' payload.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendPrivadas", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute,  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage))>  _
        Function SendPrivadas(ByVal request As sendPrivadas) As sendPrivadas1
        
        ''' <summary>
        ''' Same pattern as SendPrivadas, differing only in action and message types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendSase", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute,  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage))>  _
        Function SendSase(ByVal request As sendSase) As sendSase1
        
        ''' <summary>
        ''' Posted under the sendAlunos action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendAlunos", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute,  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage))>  _
        Function SendAlunos(ByVal request As sendAlunos) As sendAlunos1
        
        ''' <summary>
        ''' Posted under the sendReqPessoal action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendReqPessoal", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute,  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage))>  _
        Function SendReqPessoal(ByVal request As sendReqPessoal) As sendReqPessoal1
        
        ''' <summary>
        ''' The final operation; the enum below has None as 0, so an unset UploadStatus field reads
        ''' as None.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendReqFuncionamento", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute,  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage))>  _
        Function SendReqFuncionamento(ByVal request As sendReqFuncionamento) As sendReqFuncionamento1
    End Interface
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="urn:/schemas.edu.pt/misi/services")>  _
    Public Enum UploadStatus
        
        '''<remarks/>
        None = 0
        
        '''<remarks/>
        Success = 1
        
        '''<remarks/>
        [Error] = 2
    End Enum
    
End Namespace
