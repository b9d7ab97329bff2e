' Provides a view model for a dialog that searches invoice line items (DocDetail) by one chosen
' property and hands the chosen row back to its owner. The constructor restores the last searched
' property from user settings. SearchDocDetail builds a filter text from that property and
' SearchText, loads matches into auxList and publishes them sorted as DocDetailsBrowserSource. The
' select and close commands both end the dialog through the DocDetailSelected event.
Imports System.Windows
Imports UI.BaseData
Imports Api
Imports Api.Base
Imports Api.Financial
Imports System.Windows.Input
Imports System.Collections.ObjectModel
Imports Api.Invoice
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Ixtelix.Data
Imports Ixtelix.Core

Public Class InvoiceDetailsBrowserViewModel
    Inherits ViewModelBase

#Region " Private Fields "

    Private ReadOnly _app As Api.Application
    ''' <summary>
    ''' Holds the rows returned by each search; it is reused across searches and disposed in
    ''' OnDispose.
    ''' </summary>
    Private ReadOnly auxList As DocDetails
    Private _searchText As String
    Private _errorMessage As String = ""
    Private _selDocDet As DocDetail
    Private _docDetailsBrowserSource As ObservableCollection(Of DocDetail)
    Private _selProperty As PropertyInfo

#End Region

#Region " Constructo(r)(s) "

    Public Sub New(ByVal app As Api.Application)
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
        _app = app

        auxList = New DocDetails(_app.InvoiceManager, True)

        ' If the stored name matches no searchable property, SelProperty stays Nothing, which
        ' disables SearchDocDetailCommand until the user picks one. Assigning SelProperty here
        ' also runs the OnPropertyChanged override below, so the name is saved again.
        If Not String.IsNullOrWhiteSpace(My.Settings.LastSelectedProperty) Then
            Dim l = SearchableProperties.Keys.Where(Function(key) key.Name = My.Settings.LastSelectedProperty)
            Dim ky = l.FirstOrDefault
            If ky IsNot Nothing Then SelProperty = ky
        Else
            ' "PartNameRaw" is used only when nothing has been stored yet.
            Dim l = SearchableProperties.Keys.Where(Function(key) key.Name = "PartNameRaw")
            Dim ky = l.FirstOrDefault
            If ky IsNot Nothing Then SelProperty = ky
        End If

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return _app.FinancialManager
        End Get
    End Property

    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return _app.BaseDataManager
        End Get
    End Property

    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            Return _app.InvoiceManager
        End Get
    End Property

    Public ReadOnly Property DocDetailsBrowserSource As ObservableCollection(Of DocDetail)
        Get
            ' Before the first search the grid binds to an empty collection. SearchDocDetail later
            ' replaces this instance rather than filling it.
            If _docDetailsBrowserSource Is Nothing Then _docDetailsBrowserSource = New ObservableCollection(Of DocDetail)
            Return _docDetailsBrowserSource
        End Get
    End Property

    Public Property SearchText As String
        Get
            Return _searchText
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(value, _searchText) Then
                _searchText = value
                OnPropertyChanged(NameOf(SearchText))
            End If
        End Set
    End Property

    Public Property ErrorMessage As String
        Get
            Return _errorMessage
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(value, _errorMessage) Then
                _errorMessage = value
                OnPropertyChanged(NameOf(ErrorMessage))
            End If
        End Set
    End Property

    Public Property SelDocDet As DocDetail
        Get
            Return _selDocDet
        End Get
        Set(ByVal value As DocDetail)
            If Not Object.Equals(_selDocDet, value) Then
                _selDocDet = value
                OnPropertyChanged(NameOf(SelDocDet))
            End If
        End Set
    End Property

    Public Property SelProperty As PropertyInfo
        Get
            Return _selProperty
        End Get
        Set(ByVal value As PropertyInfo)
            If Not Object.Equals(_selProperty, value) Then
                _selProperty = value
                OnPropertyChanged(NameOf(SelProperty))
            End If
        End Set
    End Property

    Public ReadOnly Property SearchableProperties As Dictionary(Of PropertyInfo, String)
        Get
            If _searchableProperties Is Nothing Then
                _searchableProperties = InitSearchableProperties()
            End If
            Return _searchableProperties
        End Get
    End Property
    Private _searchableProperties As Dictionary(Of PropertyInfo, String)

    ''' <summary>
    ''' Maps each grid property of DocDetail to the label offered in the property picker. The
    ''' display attribute's ShortName is preferred and its Name is the fallback.
    ''' </summary>
    Private Function InitSearchableProperties() As Dictionary(Of PropertyInfo, String)

        Dim result As New Dictionary(Of PropertyInfo, String)

        For Each propInfo In GetPropertiesForGrid(GetType(DocDetail))

            Dim display = propInfo.GetDisplayAttribute
            Dim dispStr = ""
            If Not String.IsNullOrWhiteSpace(display.ShortName) Then
                dispStr = display.ShortName
            Else
                dispStr = display.Name
            End If

            result.Add(propInfo, dispStr)
        Next

        Return result

    End Function


#End Region

#Region " Command(s) "

    Public ReadOnly Property CloseBrowserCommand As ICommand
        Get
            If _CloseBrowserCommand Is Nothing Then _CloseBrowserCommand = New UMRelayCommand(Me.GetType.Name, AddressOf CloseBrowser, Function() True, NameOf(CloseBrowserCommand))
            Return _CloseBrowserCommand
        End Get
    End Property
    Private _CloseBrowserCommand As ICommand
    Private Sub CloseBrowser()
        ' Raising the event with Nothing tells the listener the browser was closed without a
        ' selection.
        RaiseEvent DocDetailSelected(Nothing)
    End Sub

    Public ReadOnly Property SelectDocDetailCommand As ICommand
        Get
            If _SelectDocDetailCommand Is Nothing Then _SelectDocDetailCommand = New UMRelayCommand(Me.GetType.Name, AddressOf SelectDocDetail, Function() SelDocDet IsNot Nothing, NameOf(SelectDocDetailCommand))
            Return _SelectDocDetailCommand
        End Get
    End Property
    Private _SelectDocDetailCommand As ICommand
    Public Sub SelectDocDetail()
        RaiseEvent DocDetailSelected(SelDocDet)
    End Sub

    Public ReadOnly Property SearchDocDetailCommand As ICommand
        Get
            If _SearchDocDetailCommand Is Nothing Then _SearchDocDetailCommand = New UMRelayCommand(Me.GetType.Name, AddressOf SearchDocDetail, Function() SelProperty IsNot Nothing, NameOf(SearchDocDetailCommand))
            Return _SearchDocDetailCommand
        End Get
    End Property
    Private _SearchDocDetailCommand As ICommand
    Private Sub SearchDocDetail()

        UIHelper.SetWaitCursor()

        ' Clears the old selection and message first so neither outlives a new search.
        SelDocDet = Nothing
        ErrorMessage = ""

        ' The filter starts as the bracketed property name, for example "[PartNameRaw] ", and each
        ' branch below appends the comparison.
        Dim filter As String = $"[{SelProperty.Name}] "

        'Datentyp von SelProperty muss ibernommen werden
        If SelProperty.PropertyType.IsNumericType Then
            ' TryParse would also reject an empty text, but this check gives the user a separate
            ' message for it.
            If String.IsNullOrWhiteSpace(SearchText) Then
                ErrorMessage = InvoiceStrings.MsgSearchFieldCanNotBeEmpty
                UIHelper.RemoveWaitCursor()
                Return
            End If
            Dim num As Decimal
            ' Numbers are read with the invariant culture, so "12.5" becomes "[X] = 12.5", while
            ' "12,5" is rejected.
            If Not Decimal.TryParse(SearchText, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, num) Then
                ErrorMessage = InvoiceStrings.MsgGivenSearchValueHasIncorrectFormat
                UIHelper.RemoveWaitCursor()
                Return
            End If
            filter &= $"= {num.ToString(Globalization.CultureInfo.InvariantCulture)}"

        ElseIf SelProperty.PropertyType Is GetType(Date) Then
            Dim res As DateTime
            Try
                ' Dates are typed in German culture (day.month.year) and written into the filter
                ' as 'yyyy-MM-dd'. An empty or Nothing SearchText makes Parse throw, so it ends up
                ' in the format-error branch.
                res = DateTime.Parse(SearchText, New Globalization.CultureInfo("de-DE"))
            Catch ex As Exception
                ErrorMessage = InvoiceStrings.MsgGivenSearchValueHasIncorrectFormat
                UIHelper.RemoveWaitCursor()
                Return
            End Try
            filter &= $"= '{res.ToString("yyyy-MM-dd")}'"

        Else
            ' Text properties use a contains match. Single quotes are doubled so they stay inside
            ' the literal: "ab'c" gives "LIKE '%ab''c%'". A Nothing SearchText searches for '%%'.
            filter &= $"LIKE '%{If(SearchText, "").Replace("'", "''")}%'"
        End If

        ' Maps each document header key to its document number so the result can be sorted by
        ' document number. Add throws if DocHdrs yields the same key twice.
        Dim docHdrKeys As New Dictionary(Of Guid, String)
        For Each itm In InvoiceManager.DocHdrs
            docHdrKeys.Add(itm.Key, itm.DocNr)
        Next

        auxList.Select(filter)

        ' Rows are sorted by their header's document number, then by PosiSort. A row whose header
        ' is not in InvoiceManager.DocHdrs gets a Nothing key, which the default string comparer
        ' places first.
        Dim lt = auxList.OrderBy(Function(itm) If(docHdrKeys.ContainsKey(itm.DocHdrKey), docHdrKeys(itm.DocHdrKey), Nothing)).ThenBy(Function(itm) itm.PosiSort)

        ' The field is set directly because the property has no setter, so the change is announced
        ' explicitly below.
        _docDetailsBrowserSource = New ObservableCollection(Of DocDetail)(lt)

        If Not DocDetailsBrowserSource.Any Then
            ErrorMessage = InvoiceStrings.MsgNoElementsWereFoundForFilter
        End If

        OnPropertyChanged(NameOf(DocDetailsBrowserSource))

        UIHelper.RemoveWaitCursor()

    End Sub

    Protected Overrides Sub OnDispose()
        ' auxList is disposed before the base class runs its own cleanup.
        auxList.Dispose()
        MyBase.OnDispose()
    End Sub

#End Region

#Region " Event(s) "

    ''' <summary>
    ''' The parameter carries the chosen row, or Nothing when the browser was closed.
    ''' </summary>
    Public Event DocDetailSelected(ByVal docDetail As DocDetail)

#End Region

    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)

        Select Case propertyName
            Case NameOf(SelProperty)
                ' Each change of SelProperty is saved immediately so the next instance restores
                ' it. Setting it to Nothing leaves the stored name unchanged.
                If SelProperty IsNot Nothing Then
                    My.Settings.LastSelectedProperty = SelProperty.Name
                    My.Settings.Save()
                End If
        End Select

        MyBase.OnPropertyChanged(propertyName)

    End Sub

End Class
