' Serves four localized validation messages as shared read-only properties. Each one is looked up
' by key from a single ResourceManager that is created on first use and bound to this class's
' assembly. Every lookup passes the culture held in Culture. While that culture is Nothing,
' ResourceManager uses the current thread's UI culture instead. Setting Culture before reading a
' message changes which resource set supplies the text.
Imports System.Globalization

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Public Class DispositionStrings

	''' <summary>
	''' Holds the cached manager once ResourceManager has created it, so later reads reuse the same
	''' instance.
	''' </summary>
	Private Shared resourceMan As Global.System.Resources.ResourceManager

	Private Shared resourceCulture As Global.System.Globalization.CultureInfo

	<Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
	Friend Sub New()
		MyBase.New()
	End Sub

	<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
		Get
			' Creation is lazy and has no lock. Threads that race here may each build a manager
			' with the same base name and assembly, and the last assignment is kept.
			If Object.ReferenceEquals(resourceMan, Nothing) Then
				Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.Disposition.DispositionStrings", GetType(DispositionStrings).Assembly)
				resourceMan = temp
			End If
			Return resourceMan
		End Get
	End Property

	''' <summary>
	'''   Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
	'''   Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
	''' </summary>
	<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public Shared Property Culture() As Global.System.Globalization.CultureInfo
		Get
			Return resourceCulture
		End Get
		Set(ByVal value As Global.System.Globalization.CultureInfo)
			resourceCulture = value
		End Set
	End Property

	Public Shared ReadOnly Property MsgDateToMustBeGreaterOrEqualDateFrom() As String
		Get
			' Every message getter works the same way: GetString returns Nothing if the key exists
			' in neither the requested culture nor the neutral resources.
			Return ResourceManager.GetString("MsgDateToMustBeGreaterOrEqualDateFrom", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property MsgPickUpDateMustBeGreaterOrEqualPlaceDate() As String
		Get
			Return ResourceManager.GetString("MsgPickUpDateMustBeGreaterOrEqualPlaceDate", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property MsgPlaceTimeToMustBeGreaterOrEqualPlaceTimeFrom() As String
		Get
			Return ResourceManager.GetString("MsgPlaceTimeToMustBeGreaterOrEqualPlaceTimeFrom", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property MsgTimeToMustBeGreaterOrEqualTimeFrom() As String
		Get
			Return ResourceManager.GetString("MsgTimeToMustBeGreaterOrEqualTimeFrom", resourceCulture)
		End Get
	End Property
End Class
