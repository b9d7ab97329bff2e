''' <summary>
''' Distinguishes three kinds of directory entry: root, device and folder.
''' </summary>
Public Enum DirType
    Root
    Device
    Folder
End Enum
