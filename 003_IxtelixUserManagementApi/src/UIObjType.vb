''' <summary>
''' Kinds of user interface element, numbered 1 to 7, ending with Unknown.
''' </summary>
Public Enum UIObjType

    Window = 1
    Button = 2
    Tab = 3
    MenuItem = 4
    ToggleButton = 5
    MainControl = 6
    Unknown = 7

End Enum
