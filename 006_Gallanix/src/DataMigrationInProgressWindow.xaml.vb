' Declares the window class with no members, so it adds no behavior.
Imports System.Windows

Public Class DataMigrationInProgressWindow

End Class
