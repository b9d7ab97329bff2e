' Gives typed access to icons stored in the assembly's embedded resources under the base name
' Ixtelix.TextTranslation.Icons. The shared ResourceManager is created on first use and then
' reused, and every icon property asks it for the resource of its own name, using the culture held
' in Culture. Setting Culture therefore changes all later icon reads.
Option Strict Off
Option Explicit On

''' <summary>
'''   A strongly-typed resource class, for looking up localized strings, etc.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
Friend Class Icons

    ''' <summary>
    ''' Stays Nothing until ResourceManager is first read; every icon lookup goes through that
    ''' property.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Nothing by default, in which case ResourceManager.GetObject resolves against the current
    ''' thread's CurrentUICulture.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance",
                                                                     "CA1811:AvoidUncalledPrivateCode")>
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' Builds the manager on the first read only; later reads return the cached object.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager =
                        New Global.System.Resources.ResourceManager("Ixtelix.TextTranslation.Icons", GetType(Icons).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            ' A new value applies from the next property read on; icons already returned are not
            ' changed.
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property ampel_ixtelix() As System.Drawing.Icon
        Get
            ' Falls back through parent cultures to the neutral resources when the selected
            ' culture has no entry of this name.
            Dim obj As Object = ResourceManager.GetObject("ampel_ixtelix", resourceCulture)
            ' GetObject returns Nothing when no resource has this name, and CType then yields
            ' Nothing instead of throwing.
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property ampel_sage() As System.Drawing.Icon
        Get
            ' Same lookup as the property above, keyed by its own resource name; the remaining
            ' icon properties follow this pattern.
            Dim obj As Object = ResourceManager.GetObject("ampel_sage", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property excl_ixtelix() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("excl_ixtelix", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property excl_sage() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("excl_sage", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property info_ixtelix() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("info_ixtelix", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property info_sage() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("info_sage", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property stop_ixtelix() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("stop_ixtelix", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    Friend Shared ReadOnly Property stop_sage() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("stop_sage", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property
End Class
