' Holds the user ID and password hash sent with each upload in the MISI services namespace, and
' can be serialized by both XmlSerializer and the data-contract serializer. Each property setter
' stores the value and then raises PropertyChanged with that property's name. Listeners therefore
' see every assignment, even one that repeats the old value.
Option Strict On
Option Explicit On

Imports System
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace ISIS
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>  _
    Public Class AuthenticationToken
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private userIDField As String
        
        Private passwordHashField As String
        
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Order 0 and 1 put userID before passwordHash in the serialized element; IsNullable
        ''' writes a Nothing value as an element marked nil instead of leaving it out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0),  _
         System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public Property userID() As String
            Get
                Return Me.userIDField
            End Get
            Set
                Me.userIDField = value
                Me.RaisePropertyChanged("userID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1),  _
         System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property passwordHash() As String
            Get
                Return Me.passwordHashField
            End Get
            Set
                Me.passwordHashField = value
                Me.RaisePropertyChanged("passwordHash")
            End Set
        End Property
        
        ''' <summary>
        ''' Collects any attributes in read XML that match no declared member, so they are written
        ''' back out when the object is serialized again.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Sends the event with Me as sender; when nothing is subscribed, RaiseEvent does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
