Imports System.Reflection
Imports System.Resources

' Allgemeine Informationen über eine Assembly werden über die folgenden 
' Attribute gesteuert. Ändern Sie diese Attributwerte zum Ändern der Informationen,
' die mit einer Assembly verknüpft sind.

<Assembly: AssemblyCopyright("Copyright ©  2010")> 

<Assembly: AssemblyCulture("")> 

'Durch Festlegen von ComVisible auf "False" werden die Typen in dieser Assembly
'unsichtbar für COM-Komponenten.  Wenn Sie auf einen Typ in dieser Assembly von
'COM zugreifen müssen, legen Sie das ComVisible-Attribut für diesen Typ auf "True" fest.
<Assembly: System.Runtime.InteropServices.ComVisible(False)> 

<Assembly: System.CLSCompliant(True)> 

<Assembly: NeutralResourcesLanguageAttribute("de")> 
