' Class-level attribute, allowed once per class and inherited by derived classes, that carries an
' active flag, a title and an optional resource type.
Imports System

<AttributeUsage(AttributeTargets.Class, AllowMultiple:=False, Inherited:=True)> _
Public Class RptButtonsSupportAttribute
  Inherits Attribute

  Private ReadOnly _isActive As Boolean, _title As String
  Private ReadOnly _ResourceType As System.Type

  Public Sub New()
  End Sub

  Public Sub New(isActive As Boolean, title As String)
    Me._isActive = isActive
    Me._title = title
  End Sub

  ''' <summary>
  ''' The title here is treated as a resource key and resolved through SRHelper against
  ''' resourceType. The other constructors store the title as given and leave ResourceType as
  ''' Nothing.
  ''' </summary>
  Public Sub New(isActive As Boolean, title As String, resourceType As Type)
    If resourceType Is Nothing Then Throw New ArgumentNullException("resourceType")
    If String.IsNullOrWhiteSpace(title) Then Throw New ArgumentNullException("title")

    Me._isActive = isActive
    Me._title = Core.SRHelper.Get(resourceType, title)
    Me._ResourceType = resourceType
  End Sub

  Public ReadOnly Property IsActive() As Boolean
    Get
      Return Me._isActive
    End Get
  End Property


  Public ReadOnly Property Title() As String
    Get
      Return Me._title
    End Get
  End Property

  Public ReadOnly Property ResourceType As Type
    Get
      Return Me._ResourceType
    End Get
  End Property
End Class
