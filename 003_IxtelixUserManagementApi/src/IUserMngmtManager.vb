' Contract for a manager that holds the current user name and gives one typed collection for each
' user-management table. Each table has two accessors: a plain one, and an Nld variant that takes
' a noLoadData flag. The implementation keeps the Nld variant as its own cached instance, apart
' from the plain one.
Imports System.ComponentModel

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IUserMngmtManager

    ''' <summary>
    ''' The implementation stores this on the underlying data set, not on the manager.
    ''' </summary>
    Property CurrentUser As String

    ReadOnly Property UMCommands As UMCommands
    ''' <summary>
    ''' Default indexer, so manager(True) returns the commands collection built with that flag.
    ''' </summary>
    Default ReadOnly Property UMCommandsNld(ByVal noLoadData As Boolean) As UMCommands


    ReadOnly Property UMCompaniesToUsers As UMCompaniesToUsers
    ReadOnly Property UMCompaniesToUsersNld(ByVal noLoadData As Boolean) As UMCompaniesToUsers

    ReadOnly Property UMGroups As UMGroups
    ReadOnly Property UMGroupsNld(ByVal noLoadData As Boolean) As UMGroups

    ReadOnly Property UMGroupsToCommands As UMGroupsToCommands
    ReadOnly Property UMGroupsToCommandsNld(ByVal noLoadData As Boolean) As UMGroupsToCommands

    ReadOnly Property UMLCProofs As UMLCProofs
    ReadOnly Property UMLCProofsNld(ByVal noLoadData As Boolean) As UMLCProofs

    ReadOnly Property UMTabs As UMTabs
    ReadOnly Property UMTabsNld(ByVal noLoadData As Boolean) As UMTabs

    ReadOnly Property UMUsers As UMUsers
    ReadOnly Property UMUsersNld(ByVal noLoadData As Boolean) As UMUsers


    ReadOnly Property UMWindows As UMWindows
    ReadOnly Property UMWindowsNld(ByVal noLoadData As Boolean) As UMWindows


    ReadOnly Property UMWindowsToGroups As UMWindowsToGroups
    ReadOnly Property UMWindowsToGroupsNld(ByVal noLoadData As Boolean) As UMWindowsToGroups


    ReadOnly Property UMWindowsToModules As UMWindowsToModules
    ReadOnly Property UMWindowsToModulesNld(ByVal noLoadData As Boolean) As UMWindowsToModules

End Interface
