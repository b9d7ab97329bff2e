' ErrorMsg holds one validation message tied to a type and, optionally, to one property of that
' type. It also resolves a readable name for whatever the message is about. GetDisplayName tries
' the property's DisplayAttribute name first, then its DisplayName, then its raw name. With no
' property it falls back to the type's DisplayNameAttribute and then to the type name. Type and
' descriptor are NonSerialized, so after binary deserialization only the message remains and the
' display name comes back empty.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Xml.Serialization

<Serializable()>
Public Class ErrorMsg

    <NonSerialized()>
    Private ReadOnly _type As Type

    <NonSerialized()>
    Private ReadOnly _propertyDescriptor As PropertyDescriptor

    Private ReadOnly _errMsg As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A type is required and the message must contain non-whitespace text. A Nothing descriptor is
    ''' allowed and marks a type-level message, which ErrorMsgDictionary prints without a name
    ''' prefix.
    ''' </summary>
    Public Sub New(ByVal type As Type, ByVal propertyDescriptor As PropertyDescriptor, ByVal errMsg As String)
        If type Is Nothing Then
            Throw New ArgumentNullException("type")
        ElseIf String.IsNullOrWhiteSpace(errMsg) Then
            Throw New ArgumentException("Message darf nicht leer sein!", "errMsg")
        Else
            _type = type
            _propertyDescriptor = propertyDescriptor
            _errMsg = errMsg
        End If
    End Sub

    <XmlIgnore()>
    <Browsable(False)>
    Public ReadOnly Property Type() As Type
        Get
            Return _type
        End Get
    End Property

    <XmlIgnore()>
    <Browsable(False)>
    Public ReadOnly Property PropertyDescriptor() As PropertyDescriptor
        Get
            Return _propertyDescriptor
        End Get
    End Property

    <XmlElement()>
    <Browsable(False)>
    Public ReadOnly Property Message() As String
        Get
            Return _errMsg
        End Get
    End Property

    Public Function GetDisplayName() As String
        If Not _propertyDescriptor Is Nothing Then
            ' Any exception while reading attributes falls back to the raw property name, so
            ' callers formatting error text are not interrupted by attribute problems.
            Try
                Dim displayAttrib As DataAnnotations.DisplayAttribute = GetDisplayAttribute(_propertyDescriptor)
                If Not displayAttrib Is Nothing Then
                    Return displayAttrib.Name
                ElseIf String.IsNullOrWhiteSpace(_propertyDescriptor.DisplayName) Then
                    Return _propertyDescriptor.Name
                Else
                    Return _propertyDescriptor.DisplayName
                End If
            Catch ex As Exception
                Return _propertyDescriptor.Name
            End Try
        ElseIf Not _type Is Nothing Then
            Try
                Dim displayAttrib As DisplayNameAttribute = GetDisplayNameAttribute(_type)
                If Not displayAttrib Is Nothing Then
                    Return displayAttrib.DisplayName
                Else
                    Return _type.Name
                End If
            Catch ex As Exception
                Return _type.Name
            End Try
        Else
            ' Both fields are Nothing only after the parameterless constructor or deserialization,
            ' which leaves nothing to name.
            Return ""
        End If
    End Function

    Private Shared Function GetDisplayAttribute(ByVal propertyDescriptor As PropertyDescriptor) As DataAnnotations.DisplayAttribute
        If propertyDescriptor Is Nothing Then
            Throw New ArgumentNullException("propertyDescriptor")
        Else
            Return TryCast(propertyDescriptor.Attributes(GetType(DataAnnotations.DisplayAttribute)), DataAnnotations.DisplayAttribute)
        End If
    End Function

    Private Shared Function GetDisplayNameAttribute(ByVal type As Type) As DisplayNameAttribute
        If type Is Nothing Then
            Throw New ArgumentNullException("type")
        Else
            ' Passing True also finds a DisplayNameAttribute declared on a base class; the first
            ' one returned is used.
            Return TryCast(type.GetCustomAttributes(GetType(DisplayNameAttribute), True).FirstOrDefault(), DisplayNameAttribute)
        End If
    End Function

End Class
