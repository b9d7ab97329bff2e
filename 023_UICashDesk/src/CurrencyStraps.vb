Imports System.ComponentModel
Imports System.Globalization
Imports Api.CashDesk

''' <summary>
''' Count of one Swiss franc note or coin in the cash drop; NoteType is its face value as the
''' buttons show it ("1000" … "0.05").
''' </summary>
Public Class CurrencyStrap
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Backing field of Count, starting at 0 for every new strap.
    ''' </summary>
    Private _count As Integer

    Public Sub New(noteType As String)
        Me.NoteType = noteType
        ' A comma is turned into a dot before the invariant parse, so "0,5" and "0.5" both give
        ' 0.5; text that is not a number throws a FormatException here.
        Value = Decimal.Parse(noteType.Replace(",", "."), CultureInfo.InvariantCulture)
    End Sub

    Public ReadOnly Property NoteType As String
    Public ReadOnly Property Value As Decimal

    Public Property Count As Integer
        Get
            Return _count
        End Get
        Set(value As Integer)
            ' Setting the same count again raises no change event, so TotalCashAmount is only
            ' signalled on a real change.
            If _count = value Then Return
            _count = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Count)))
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class

''' <summary>
''' The counted notes and coins of a cash drop and their total.
''' </summary>
Public Class CurrencyStraps
    Implements INotifyPropertyChanged

    Public ReadOnly Property CashDevice As CashDevice
    ''' <summary>
    ''' Each strap is created once with the object, so every call of Straps returns the same
    ''' thirteen instances and the handlers below stay attached to them.
    ''' </summary>
    Public ReadOnly Property CHF1000 As New CurrencyStrap("1000")
    Public ReadOnly Property CHF200 As New CurrencyStrap("200")
    Public ReadOnly Property CHF100 As New CurrencyStrap("100")
    Public ReadOnly Property CHF50 As New CurrencyStrap("50")
    Public ReadOnly Property CHF20 As New CurrencyStrap("20")
    Public ReadOnly Property CHF10 As New CurrencyStrap("10")
    Public ReadOnly Property CHF5 As New CurrencyStrap("5")
    Public ReadOnly Property CHF2 As New CurrencyStrap("2")
    Public ReadOnly Property CHF1 As New CurrencyStrap("1")
    Public ReadOnly Property CHF05 As New CurrencyStrap("0.5")
    Public ReadOnly Property CHF02 As New CurrencyStrap("0.2")
    Public ReadOnly Property CHF01 As New CurrencyStrap("0.1")
    Public ReadOnly Property CHF005 As New CurrencyStrap("0.05")

    Public Sub New(cashDevice As CashDevice)
        Me.CashDevice = cashDevice
        ' Any change of Count on any strap is passed on as a change of TotalCashAmount, so
        ' bindings to the total follow each count.
        For Each strap In Straps
            AddHandler strap.PropertyChanged, Sub() RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(TotalCashAmount)))
        Next
    End Sub

    Public ReadOnly Property Straps As CurrencyStrap()
        Get
            ' A new array on each call, always in falling face value from 1000 to 0.05.
            Return {CHF1000, CHF200, CHF100, CHF50, CHF20, CHF10, CHF5, CHF2, CHF1, CHF05, CHF02, CHF01, CHF005}
        End Get
    End Property

    Public ReadOnly Property TotalCashAmount As Single
        Get
            ' Summed as Decimal, then converted to Single: two 20 notes and three 0.05 coins give
            ' 40.15 in Decimal, which CSng turns into the nearest Single value.
            Return CSng(Straps.Sum(Function(strap) strap.Value * strap.Count))
        End Get
    End Property

    ''' <summary>Adds one note or coin of the strap's value.</summary>
    Public Sub UpdateStrap(strap As CurrencyStrap)
        ' The match is by Value, not by instance, so a strap built elsewhere with the same face
        ' value still adds to this set's strap; a value not in the list changes nothing.
        Dim counted = Straps.FirstOrDefault(Function(itm) itm.Value = strap.Value)
        If counted IsNot Nothing Then counted.Count += 1
    End Sub

    Public Sub Reset()
        For Each strap In Straps
            ' Each strap that was not already 0 raises its own TotalCashAmount notice.
            strap.Count = 0
        Next
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
