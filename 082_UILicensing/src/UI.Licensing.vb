''' <summary>
''' Application kinds and UI object categories used for licensing access entries.
''' </summary>
Public Enum AppType As Integer
    disposal = 1
    Invocing_App = 2
End Enum

Public Enum UIObjType As Integer
    Window = 1
    Button = 2
    Tab = 3
    MenuItem = 4
End Enum
