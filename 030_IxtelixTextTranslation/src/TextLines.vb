''' <summary>
''' Eine Zeile (ein Datensatz von 1024 Zeichen) einer Sprachdatei.
''' </summary>
Public Class TextLine

    Private ReadOnly _number As Integer
    Private ReadOnly _text As String

    Public Sub New(ByVal line As String, ByVal number As Integer)
        _text = If(line, "").Replace(ChrW(0), " "c).Trim()
        _number = number
    End Sub

    ''' <summary>
    ''' Nummer des Datensatzes, ab 0.
    ''' </summary>
    Public ReadOnly Property Number() As Integer
        Get
            Return _number
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return _text
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _text
    End Function

End Class

''' <summary>
''' Die Zeilen einer Sprachdatei, in der Reihenfolge der Datensätze.
''' </summary>
Public Class TextLines
    Inherits System.Collections.ObjectModel.Collection(Of TextLine)

    Public ReadOnly Property ItemByNumber(ByVal number As Integer) As TextLine
        Get
            Return Me.FirstOrDefault(Function(itm) itm.Number = number)
        End Get
    End Property

End Class
