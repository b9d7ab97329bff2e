''' <summary>
''' Values start at 1, so an unset zero value matches neither cleanup mode.
''' </summary>
Public Enum ReferentialCleanupMode
    ''' <summary>
    ''' Remove rows with referential values that are not found in an other table
    ''' </summary>
    OrphansWithoutParent = 1
    ''' <summary>
    ''' Remove rows with referential values that are not found in selected parent rows.
    ''' The parent rows need to be resolved in an other order (from parent to child)
    ''' </summary>
    ChildrenOfRemovedParents = 2
End Enum
