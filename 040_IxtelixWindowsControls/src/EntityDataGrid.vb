Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Data

''' <summary>
''' DataGrid für Entitäten: die automatisch erzeugten Spalten folgen den Metadaten der
''' Eigenschaften (EntityMemberMetadata): ohne Metadaten oder mit Usage Hidden/None keine Spalte,
''' Usage View nur lesend; die Überschrift ist der DisplayName.
''' </summary>
Public Class EntityDataGrid
    Inherits DataGrid

    Private _isEditing As Boolean

    ''' <summary>
    ''' True, solange eine Zelle bearbeitet wird.
    ''' </summary>
    Public ReadOnly Property IsEditing As Boolean
        Get
            Return _isEditing
        End Get
    End Property

    Protected Overrides Sub OnBeginningEdit(e As DataGridBeginningEditEventArgs)
        MyBase.OnBeginningEdit(e)
        If Not e.Cancel Then _isEditing = True
    End Sub

    Protected Overrides Sub OnCellEditEnding(e As DataGridCellEditEndingEventArgs)
        MyBase.OnCellEditEnding(e)
        If Not e.Cancel Then _isEditing = False
    End Sub

    Protected Overrides Sub OnAutoGeneratingColumn(e As DataGridAutoGeneratingColumnEventArgs)
        Dim pd As PropertyDescriptor = TryCast(e.PropertyDescriptor, PropertyDescriptor)
        Dim meta As EntityMemberMetadataAttribute = If(pd Is Nothing, Nothing, TryCast(pd.Attributes(GetType(EntityMemberMetadataAttribute)), EntityMemberMetadataAttribute))
        If meta Is Nothing OrElse meta.Usage = Usage.Hidden OrElse meta.Usage = Usage.None Then
            e.Cancel = True
        Else
            e.Column.Header = pd.DisplayName
            If meta.Usage = Usage.View Then e.Column.IsReadOnly = True
        End If
        MyBase.OnAutoGeneratingColumn(e)
    End Sub

    ''' <summary>
    ''' False: the rows are not edited in the grid (read-only), e.g. where a detail panel edits them.
    ''' </summary>
    Public Property AllowUpdateScenarios As Boolean
        Get
            Return Not IsReadOnly
        End Get
        Set(value As Boolean)
            IsReadOnly = Not value
        End Set
    End Property

    ''' <summary>
    ''' Automatic: the columns come from the entity metadata when the grid defines none itself.
    ''' </summary>
    Public Property ColumnsCreation As ColumnsCreationMode

    ''' <summary>Name of the resource holding the grid's column settings.</summary>
    Public Property ColumnSettingResource As String

    Protected Overrides Sub OnInitialized(e As EventArgs)
        MyBase.OnInitialized(e)
        If ColumnsCreation = ColumnsCreationMode.Automatic Then AutoGenerateColumns = (Columns.Count = 0)
    End Sub


    Public Shared ReadOnly ItemsSlaveProperty As DependencyProperty = DependencyProperty.Register(
        "ItemsSlave", GetType(System.Collections.IEnumerable), GetType(EntityDataGrid), New PropertyMetadata(Nothing, AddressOf OnItemsSlaveChanged))

    ''' <summary>
    ''' Die Einträge einer Unterliste, die das Raster zeigt (wie ItemsSource).
    ''' </summary>
    Public Property ItemsSlave As System.Collections.IEnumerable
        Get
            Return CType(GetValue(ItemsSlaveProperty), System.Collections.IEnumerable)
        End Get
        Set(value As System.Collections.IEnumerable)
            SetValue(ItemsSlaveProperty, value)
        End Set
    End Property

    Private Shared Sub OnItemsSlaveChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(d, EntityDataGrid).ItemsSource = CType(e.NewValue, System.Collections.IEnumerable)
    End Sub

    ''' <summary>Name of the stored view (column layout) of this grid.</summary>
    Public Property TableViewName As String

    ''' <summary>Visibility of the columns given in ColumnDefinitionList that set none of their own.</summary>
    Public Property ColumnVisibility As Visibility = Visibility.Visible

    Private ReadOnly _columnDefinitionList As New System.Collections.ObjectModel.Collection(Of EntityDataGridTextColumnDefinition)

    ''' <summary>
    ''' Text columns given in XAML; they become the grid's columns when it is initialised.
    ''' </summary>
    Public ReadOnly Property ColumnDefinitionList As System.Collections.ObjectModel.Collection(Of EntityDataGridTextColumnDefinition)
        Get
            Return _columnDefinitionList
        End Get
    End Property

    Private Sub EntityDataGrid_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        For Each def As EntityDataGridTextColumnDefinition In _columnDefinitionList
            Columns.Add(New DataGridTextColumn With {
                .Header = If(def.Header, def.PropertyName),
                .Binding = New System.Windows.Data.Binding(def.PropertyName),
                .Width = def.Width,
                .IsReadOnly = def.IsReadOnly,
                .Visibility = If(def.Visibility = Visibility.Visible, ColumnVisibility, def.Visibility)})
        Next
    End Sub

End Class

''' <summary>How an EntityDataGrid gets its columns.</summary>
Public Enum ColumnsCreationMode
    Manual
    Automatic
End Enum

''' <summary>
''' EntityDataGrid, dessen Spalten sich über das Kontextmenü (DgManagerWindow) anordnen und
''' ausblenden lassen; die Einstellungen verwaltet DgManager.
''' </summary>
Public Class EntityDataGridWithDgMngr
    Inherits EntityDataGrid

    Private _menuItem As MenuItem

    Private Sub EntityDataGridWithDgMngr_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If ContextMenu Is Nothing Then ContextMenu = New ContextMenu()
        If _menuItem Is Nothing Then
            _menuItem = New MenuItem With {.Header = "Spalten einstellen..."}
            AddHandler _menuItem.Click, AddressOf MenuItem_Click
            ContextMenu.Items.Add(_menuItem)
        End If
        DgManager.Current.ApplyDgSetting(Me, DgManager.Current.GetDgSetting(Me))
    End Sub

    Private Sub MenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim setting As DgSetting = DgManager.Current.GetDgSetting(Me)
        If setting Is Nothing Then Return
        DgManager.Current.IsGlobal = False
        DgManager.Current.CurrentDgSetting = setting
        Dim win As New DgManagerWindow With {.Owner = Window.GetWindow(Me)}
        win.ctrlDgManager.DataContext = setting
        win.ShowDialog()
        DgManager.Current.ApplyDgSetting(Me, DgManager.Current.GetDgSetting(Me))
    End Sub

End Class

''' <summary>
''' ComboBox-Spalte, deren ComboBox beim Bearbeiten eingebbar sein und Text suchen kann.
''' </summary>
Public Class DataGridExtComboBoxColumn
    Inherits DataGridComboBoxColumn

    Public Property IsEditable As Boolean
    Public Property IsTextSearchEnabled As Boolean = True

    Protected Overrides Function GenerateEditingElement(cell As DataGridCell, dataItem As Object) As FrameworkElement
        Dim element As FrameworkElement = MyBase.GenerateEditingElement(cell, dataItem)
        Dim combo As ComboBox = TryCast(element, ComboBox)
        If combo IsNot Nothing Then
            combo.IsEditable = IsEditable
            combo.IsTextSearchEnabled = IsTextSearchEnabled
        End If
        Return element
    End Function

End Class

''' <summary>
''' A text column of an EntityDataGrid, given in XAML by the name of the property it shows.
''' </summary>
Public Class EntityDataGridTextColumnDefinition
    Public Property PropertyName As String
    Public Property Header As Object
    Public Property Width As DataGridLength = DataGridLength.Auto
    Public Property Visibility As Visibility = Visibility.Visible
    Public Property IsReadOnly As Boolean = True
End Class
