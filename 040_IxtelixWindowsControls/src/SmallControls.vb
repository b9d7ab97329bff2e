Imports System.Collections
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media

''' <summary>
''' Springt im umgebenden MainControl zum ersten Datensatz.
''' </summary>
Public Class FirstButton
    Inherits Button

    Public Sub New()
        Content = "|<"
    End Sub

    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        MoveTo(Me, True)
    End Sub

    ''' <summary>
    ''' Macht im MainControl um den Knopf den ersten oder letzten Eintrag der Liste zum aktuellen.
    ''' </summary>
    Friend Shared Sub MoveTo(btn As Button, first As Boolean)
        Dim main As MainControl = Ixtelix.Windows.Tools.UIHelper.FindVisualParent(Of MainControl)(btn)
        Dim list As IList = TryCast(If(main?.BrowserItemsSource, TryCast(main?.DataContext, IEnumerable)), IList)
        If list IsNot Nothing AndAlso list.Count > 0 Then main.Current = list(If(first, 0, list.Count - 1))
    End Sub

End Class

''' <summary>
''' Springt im umgebenden MainControl zum letzten Datensatz.
''' </summary>
Public Class LastButton
    Inherits Button

    Public Sub New()
        Content = ">|"
    End Sub

    Protected Overrides Sub OnClick()
        MyBase.OnClick()
        FirstButton.MoveTo(Me, False)
    End Sub

End Class

''' <summary>
''' Suchfeld: Enter macht im umgebenden MainControl den ersten Eintrag von Source zum aktuellen,
''' dessen Text den eingegebenen enthält.
''' </summary>
Public Class SearchField
    Inherits TextBox

    Public Shared ReadOnly SourceProperty As DependencyProperty = DependencyProperty.Register("Source", GetType(IEnumerable), GetType(SearchField))

    Public Property Source As IEnumerable
        Get
            Return CType(GetValue(SourceProperty), IEnumerable)
        End Get
        Set(value As IEnumerable)
            SetValue(SourceProperty, value)
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.Key <> Key.Enter OrElse Source Is Nothing OrElse String.IsNullOrWhiteSpace(Text) Then Return
        Dim main As MainControl = Ixtelix.Windows.Tools.UIHelper.FindVisualParent(Of MainControl)(Me)
        For Each itm As Object In Source
            If itm IsNot Nothing AndAlso itm.ToString().IndexOf(Text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                If main IsNot Nothing Then main.Current = itm
                Exit For
            End If
        Next
        e.Handled = True
    End Sub

End Class

''' <summary>
''' Textfeld ohne Rahmen.
''' </summary>
Public Class FlatTextBox
    Inherits TextBox

    Public Sub New()
        BorderThickness = New Thickness(0)
        Background = Brushes.Transparent
    End Sub

End Class

''' <summary>
''' Legt über den Inhalt eine halbdurchsichtige Fläche mit OverlayMessage und sperrt ihn, solange
''' OverlayMessage nicht leer ist.
''' </summary>
Public Class OverlayControl
    Inherits ContentControl

    Public Shared ReadOnly OverlayMessageProperty As DependencyProperty = DependencyProperty.Register("OverlayMessage", GetType(String), GetType(OverlayControl), New PropertyMetadata(Nothing, AddressOf OnOverlayMessageChanged))
    Private Shared ReadOnly IsOverlayShownKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("IsOverlayShown", GetType(Boolean), GetType(OverlayControl), New PropertyMetadata(False))
    Public Shared ReadOnly IsOverlayShownProperty As DependencyProperty = IsOverlayShownKey.DependencyProperty

    Public Property OverlayMessage As String
        Get
            Return CStr(GetValue(OverlayMessageProperty))
        End Get
        Set(value As String)
            SetValue(OverlayMessageProperty, value)
        End Set
    End Property

    Public ReadOnly Property IsOverlayShown As Boolean
        Get
            Return CBool(GetValue(IsOverlayShownProperty))
        End Get
    End Property

    Private Shared Sub OnOverlayMessageChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        d.SetValue(IsOverlayShownKey, Not String.IsNullOrEmpty(CStr(e.NewValue)))
    End Sub

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(OverlayControl), New FrameworkPropertyMetadata(GetType(OverlayControl)))
    End Sub

End Class

''' <summary>
''' Hülle um einen Bereich; zeigt den Inhalt unverändert.
''' </summary>
Public Class BusyWatcher
    Inherits ContentControl
End Class

''' <summary>
''' Vergleicht einen Enum-Wert mit dem ConverterParameter (für RadioButtons): True bei Gleichheit;
''' zurück wird beim Ankreuzen der Parameter gesetzt.
''' </summary>
Public Class EnumToBooleanConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing OrElse parameter Is Nothing Then Return False
        Return value.ToString().Equals(parameter.ToString())
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        If CBool(value) Then Return parameter
        Return Binding.DoNothing
    End Function

End Class
