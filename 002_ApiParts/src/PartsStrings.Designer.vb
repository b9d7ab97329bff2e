Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Public Class PartsStrings

  Private Shared resourceMan As Global.System.Resources.ResourceManager

  Private Shared resourceCulture As Global.System.Globalization.CultureInfo

  Friend Sub New()
    MyBase.New()
  End Sub

  '''<summary>
  '''  Returns the cached ResourceManager instance used by this class.
  '''</summary>
  <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
  Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
    Get
      If Object.ReferenceEquals(resourceMan, Nothing) Then
        Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.Parts.PartsStrings", GetType(PartsStrings).Assembly)
        resourceMan = temp
      End If
      Return resourceMan
    End Get
  End Property

  '''<summary>
  '''  Overrides the current thread's CurrentUICulture property for all
  '''  resource lookups using this strongly typed resource class.
  '''</summary>
  <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
  Public Shared Property Culture() As Global.System.Globalization.CultureInfo
    Get
      Return resourceCulture
    End Get
    Set(ByVal value As Global.System.Globalization.CultureInfo)
      resourceCulture = value
    End Set
  End Property

  Public Shared ReadOnly Property ObjectIdentifierIsNull() As String
    Get
      Return ResourceManager.GetString("ObjectIdentifierIsNull", resourceCulture)
    End Get
  End Property

  Public Shared ReadOnly Property ObjectIDManAlreadyExists() As String
    Get
      Return ResourceManager.GetString("ObjectIDManAlreadyExists", resourceCulture)
    End Get
  End Property

  Public Shared ReadOnly Property ObjectIDManIsEmpty() As String
    Get
      Return ResourceManager.GetString("ObjectIDManIsEmpty", resourceCulture)
    End Get
  End Property

  Public Shared ReadOnly Property ObjectItemTypeIsNull() As String
    Get
      Return ResourceManager.GetString("ObjectItemTypeIsNull", resourceCulture)
    End Get
  End Property

  Public Shared ReadOnly Property ObjectTypeIsNull() As String
    Get
      Return ResourceManager.GetString("ObjectTypeIsNull", resourceCulture)
    End Get
  End Property

  Public Shared ReadOnly Property RentalFromIsNull() As String
    Get
      Return ResourceManager.GetString("RentalFromIsNull", resourceCulture)
    End Get
  End Property

  Public Shared ReadOnly Property RentalToIsbiggerThan() As String
    Get
      Return ResourceManager.GetString("RentalToIsbiggerThan", resourceCulture)
    End Get
  End Property

  Public Shared ReadOnly Property RentalToIsNull() As String
    Get
      Return ResourceManager.GetString("RentalToIsNull", resourceCulture)
    End Get
  End Property
End Class
