Option Strict On
Option Explicit On

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
Friend Class CarsPoolStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("Api.CarsPool.CarsPoolStrings", GetType(CarsPoolStrings).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Der Name darf nicht leer sein..
    '''</summary>
    Friend Shared ReadOnly Property ErrorNameCannotBeEmpty() As String
        Get
            Return ResourceManager.GetString("ErrorNameCannotBeEmpty")
        End Get
    End Property
End Class
