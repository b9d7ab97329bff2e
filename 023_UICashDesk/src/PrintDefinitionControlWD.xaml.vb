' Holds no code of its own; the class takes its content from its XAML markup.
Imports System.Windows.Controls

Public Class PrintDefinitionControlWD

End Class
