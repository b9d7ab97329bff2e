''' <summary>
''' Window class that inherits UMWindowRights and declares no members of its own.
''' </summary>
Public Class WeighingDataWindowSmall
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

End Class
