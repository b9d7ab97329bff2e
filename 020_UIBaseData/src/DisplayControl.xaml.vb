Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.Common
Imports System.Windows


Public Class DisplayControl

    REM über den Eigenschaftaufruf des ItemsCollection in welcher Imports eigene gemacht werden können

    ''' <summary>
    ''' bereitstellen der Eigenschaftsprüfung (einlesen, zuweisen, GenerateTabs)
    ''' </summary>
    ''' <remarks></remarks>
    Private _itemsCollection As IEnumerable(Of ItemsSourceInfo)
    Private WithEvents _currGridC As GridControl '-> aktueller GridControl welcher im Tab sich befindet

#Region "Eigenschaften"

    Public ReadOnly Property CurrGridC As GridControl
        Get
            ' Reading this property reassigns the WithEvents field. IsAdminModeOnChanged is
            ' therefore handled only for the grid selected at the last read. With no tab selected
            ' the result is Nothing.
            _currGridC = DirectCast(tab_with_grid_control.SelectedContent, GridControl)
            Return _currGridC
        End Get
    End Property


    ''' <summary>
    ''' Property ItemsCollection entspricht der Rückgabe der ItemsSource aus der
    ''' Tabelle
    ''' </summary>
    ''' <value>ItemsCollection enthält die Itemsource als Property</value>
    ''' <returns>IEnumerable(Of ItemsSourceInfo)</returns>
    Public Property ItemsCollection As IEnumerable(Of ItemsSourceInfo)
        Get
            Return _itemsCollection
        End Get
        Set(ByVal value As IEnumerable(Of ItemsSourceInfo))
            _itemsCollection = value
            ' Each assignment adds one tab per item and keeps any tabs already present. The value
            ' must not be Nothing, because GenerateTabs enumerates it.
            GenerateTabs()
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Der Name der Klasse bestimmt die Anzahl der Headers in den Tabulators
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateTabs()
        ' One-based counter, used only for the fallback headers "Header 1", "Header 2" and so on.
        Dim No As Integer = 0

        For Each Item As ItemsSourceInfo In ItemsCollection
            'Wenn Item gefunden dann instanzieren Sie den Eigentyp
            No += 1
            Dim tab = New TabItem()
            ' Each ItemsSource must implement IDataTableObject, otherwise the cast throws.
            Dim dispAttrs As DisplayNameAttribute =
                    System.Attribute.GetCustomAttribute(DirectCast(Item.ItemsSource, IDataTableObject).ItemType, GetType(DisplayNameAttribute))
            'Header Name müsste dann DisplayName der DTO erhalten, oder einfach bei dem Tabulator eine Anzahl nummer 1 2
            If dispAttrs IsNot Nothing Then ' Wenn dispAttrs "0" ist, kann es sein das z.B. In der T_Kostenstelle/T_KostenstellenDTO vom Header "Kostenstelle" aus dem displayname ist, ausgehen bis vorne

                ' Only a leading "tbl" is removed, and the match is case-sensitive:
                ' "tblKostenstelle" becomes "KOSTENSTELLE".
                If dispAttrs.DisplayName.IndexOf("tbl") = 0 Then 'Attribut.DisplayName Lesen und durchsuchen "tbl"
                    tab.Header = Replace(dispAttrs.DisplayName, "tbl", "", 1, 1, CompareMethod.Binary).ToUpper
                Else
                    Dim headerText As String = dispAttrs.DisplayName.ToUpper
                    If String.IsNullOrWhiteSpace(headerText) Then
                        tab.Header = "Header " + No.ToString
                    Else
                        tab.Header = headerText
                    End If
                End If
            Else
                tab.Header = "Header " + No.ToString
            End If

            ' Was her gelesen wird ist eine Attribute in welcher den Klassennamen angezeigt wird, anstelle der Überprüfung 

            Dim grid = New GridControl
            AddHandler grid.SelectedItemChanged, AddressOf dataGrid_SelectedItemChanged
            grid.ItemsSourceInfo = Item
            tab.Content = grid
            tab_with_grid_control.Items.Add(tab)
        Next Item
    End Sub

#End Region


#Region "Events"

    Private Sub dataGrid_SelectedItemChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim gridC = TryCast(sender, GridControl)
        If gridC Is Nothing Then Return

        ' Grid selection is passed to the edit buttons here. The other direction is handled in
        ' ctrlEditButtons_CurrentChanged.
        ctrlEditButtons.Current = gridC.SelectedItem

        Dim detailsC = TryCast(tab_with_grid_control.SelectedContent, GridControl)
        If detailsC IsNot Nothing AndAlso detailsC.DetailsControl IsNot Nothing Then
            detailsC.DetailsControl.Focus()
        End If
    End Sub

    Private Sub ctrlEditButtons_CurrentChanged(ByVal sender As System.Object,
                                               ByVal e As System.Windows.RoutedEventArgs) _
        Handles ctrlEditButtons.CurrentChanged
        If CurrGridC Is Nothing Then Return

        CurrGridC.SelectedItem = ctrlEditButtons.Current

        Dim detailsC = TryCast(tab_with_grid_control.SelectedContent, GridControl)
        ' prüfen ob es GridControl ist weil es noch TabControl und GridControl gibt
        If detailsC IsNot Nothing AndAlso detailsC.DetailsControl IsNot Nothing Then
            detailsC.DetailsControl.Focus()
        End If
    End Sub

    Private Sub TabControl_SelectionChanged(ByVal sender As System.Object,
                                            ByVal e As System.Windows.Controls.SelectionChangedEventArgs) _
        Handles tab_with_grid_control.SelectionChanged
        If TypeOf e.Source Is TabControl Then
            Dim dataTbleObj = TryCast(ctrlEditButtons.DataContext, IDataTableObject)
            ' Pending changes are saved while the edit buttons still hold the previous table,
            ' before their DataContext switches to the new one.
            If dataTbleObj IsNot Nothing Then DataUIHelper.TrySave(dataTbleObj, UIHelper.GetWindowTitle(Me), True, True, False)
            ' Reading CurrGridC here also moves the IsAdminModeOnChanged handler to the newly
            ' selected grid.
            ctrlEditButtons.DataContext = CurrGridC.ItemsSourceInfo.ItemsSource
            CheckAdminMode()
        End If

    End Sub

    Private Sub ctrlEditButtons_NewButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) _
        Handles ctrlEditButtons.NewButtonClick

        Dim detailsC As GridControl = TryCast(tab_with_grid_control.SelectedContent, GridControl)

        If detailsC IsNot Nothing AndAlso detailsC.DetailsControl IsNot Nothing Then
            Dim _FocusControlName = detailsC.ItemsSourceInfo.FocusControlName
            If Not (String.IsNullOrWhiteSpace(_FocusControlName)) Then
                ' The name is resolved in the details control's name scope. A missing name or a
                ' non-Control element leaves focus unchanged.
                Dim fE = TryCast(detailsC.DetailsControl.FindName(_FocusControlName), Control)
                If fE IsNot Nothing Then
                    fE.Focus()
                    Keyboard.Focus(fE)
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub _currGridC_IsAdminModeOnChanged(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles _currGridC.IsAdminModeOnChanged
        CheckAdminMode()
    End Sub

    Private Sub CheckAdminMode()
        ' Without admin mode support, editing is always allowed and New is re-enabled.
        ' AllowEditable on the browser control is not touched here.
        If Not CurrGridC.browser_control.AllowAdminMode Then
            ctrlEditButtons.AllowEditing = True
            If ctrlEditButtons.NewButtonIsEnabled = False Then ctrlEditButtons.NewButtonIsEnabled = True
            Return
        End If

        ' With admin mode supported, editing on both the buttons and the browser control follows
        ' IsAdminModeOn. The New button state is left as it is.
        If CurrGridC.IsAdminModeOn Then
            ctrlEditButtons.AllowEditing = True
            CurrGridC.browser_control.AllowEditable = True
        Else
            ctrlEditButtons.AllowEditing = False
            CurrGridC.browser_control.AllowEditable = False
        End If
    End Sub
End Class
