Imports System.Globalization
Imports System.Resources

''' <summary>
''' Zugriff auf die Texte dieses Namensraums (Ressource Strings).
''' </summary>
Friend Module ResMngr

  ''' <summary>
  ''' Looks up the resource "&lt;namespace of ResMngr&gt;.Strings" in this module's own assembly.
  ''' </summary>
  Private ReadOnly s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".Strings", GetType(ResMngr).Assembly)

  Public ReadOnly Property Manager() As ResourceManager
    Get
      Return s_resMgr
    End Get
  End Property

  ''' <summary>
  ''' Uses the current UI culture; ResourceManager.GetString returns Nothing for an unknown name.
  ''' </summary>
  Public Function [Get](resourceName As String) As String
    Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
  End Function

End Module
