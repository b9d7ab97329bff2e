Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup

''' <summary>
''' Attached settings of an input field in a form: its caption, the caption's width and place,
''' read-only and the rule its value must follow.
''' </summary>
Public NotInheritable Class FormProperties

    Private Sub New()
    End Sub

    Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.RegisterAttached("Caption", GetType(String), GetType(FormProperties))
    ''' <summary>
    ''' NaN marks "no width set". It never equals itself, so consumers must test it with
    ''' Double.IsNaN.
    ''' </summary>
    Public Shared ReadOnly CaptionWidthProperty As DependencyProperty = DependencyProperty.RegisterAttached("CaptionWidth", GetType(Double), GetType(FormProperties), New PropertyMetadata(Double.NaN))
    Public Shared ReadOnly LabelArrangementProperty As DependencyProperty = DependencyProperty.RegisterAttached("LabelArrangement", GetType(LabelArrangement), GetType(FormProperties), New PropertyMetadata(LabelArrangement.Left))
    Public Shared ReadOnly ValidationEvaluatorProperty As DependencyProperty = DependencyProperty.RegisterAttached("ValidationEvaluator", GetType(ValidationEvaluator), GetType(FormProperties))
    ''' <summary>
    ''' Only IsReadOnly acts on its own through a callback; the other attached values are just
    ''' stored for whatever layout or validation code reads them.
    ''' </summary>
    Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "IsReadOnly", GetType(Boolean), GetType(FormProperties), New PropertyMetadata(False, AddressOf OnIsReadOnlyChanged))

    ''' <summary>
    ''' The Get/Set pairs are the accessor pattern XAML needs to recognise these as attached
    ''' properties, such as FormProperties.Caption.
    ''' </summary>
    Public Shared Function GetCaption(element As DependencyObject) As String
        Return CStr(element.GetValue(CaptionProperty))
    End Function

    Public Shared Sub SetCaption(element As DependencyObject, value As String)
        element.SetValue(CaptionProperty, value)
    End Sub

    Public Shared Function GetCaptionWidth(element As DependencyObject) As Double
        Return CDbl(element.GetValue(CaptionWidthProperty))
    End Function

    Public Shared Sub SetCaptionWidth(element As DependencyObject, value As Double)
        element.SetValue(CaptionWidthProperty, value)
    End Sub

    Public Shared Function GetLabelArrangement(element As DependencyObject) As LabelArrangement
        Return CType(element.GetValue(LabelArrangementProperty), LabelArrangement)
    End Function

    Public Shared Sub SetLabelArrangement(element As DependencyObject, value As LabelArrangement)
        element.SetValue(LabelArrangementProperty, value)
    End Sub

    Public Shared Function GetValidationEvaluator(element As DependencyObject) As ValidationEvaluator
        Return CType(element.GetValue(ValidationEvaluatorProperty), ValidationEvaluator)
    End Function

    Public Shared Sub SetValidationEvaluator(element As DependencyObject, value As ValidationEvaluator)
        element.SetValue(ValidationEvaluatorProperty, value)
    End Sub

    Public Shared Function GetIsReadOnly(element As DependencyObject) As Boolean
        Return CBool(element.GetValue(IsReadOnlyProperty))
    End Function

    Public Shared Sub SetIsReadOnly(element As DependencyObject, value As Boolean)
        element.SetValue(IsReadOnlyProperty, value)
    End Sub

    ''' <summary>
    ''' A text box becomes read-only; other controls are disabled.
    ''' </summary>
    Private Shared Sub OnIsReadOnlyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Text boxes become read-only but stay selectable. Other UI elements are disabled
        ' outright, and setting False later re-enables them, overriding any IsEnabled set
        ' elsewhere. Non-UIElement targets are ignored, and the default False never triggers the
        ' callback.
        Dim txt As Primitives.TextBoxBase = TryCast(d, Primitives.TextBoxBase)
        If txt IsNot Nothing Then
            txt.IsReadOnly = CBool(e.NewValue)
        ElseIf TypeOf d Is UIElement Then
            CType(d, UIElement).IsEnabled = Not CBool(e.NewValue)
        End If
    End Sub

End Class

''' <summary>Where the caption of a form field stands.</summary>
Public Enum LabelArrangement
    Left
    AboveLeft
    Above
    Right
End Enum

''' <summary>The rule a form field's value follows.</summary>
Public Enum ValidationMode
    None
    Required
    [Integer]
    AlphaNumeric
End Enum

''' <summary>
''' The rule (Mode) a form field's value follows.
''' </summary>
Public Class ValidationEvaluator

    ''' <summary>
    ''' Mode defaults to None, the enum's first member.
    ''' </summary>
    Public Property Mode As ValidationMode

End Class

''' <summary>
''' The values of an enum, as a markup extension ({ixtelix:EnumBindingSource EnumType=...}) or as
''' the attached EnumType, which fills an ItemsControl's ItemsSource.
''' </summary>
Public Class EnumBindingSourceExtension
    Inherits MarkupExtension

    Public Shared ReadOnly EnumTypeProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "EnumType", GetType(Type), GetType(EnumBindingSourceExtension), New PropertyMetadata(Nothing, AddressOf OnEnumTypeChanged))

    Public Sub New()
    End Sub

    ''' <summary>
    ''' This constructor allows the positional form with an x:Type argument.
    ''' </summary>
    Public Sub New(enumType As Type)
        Me.EnumType = enumType
    End Sub

    Public Property EnumType As Type

    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        ' Without EnumType this returns Nothing. Enum.GetValues throws ArgumentException for a
        ' type that is not an enum.
        Return If(EnumType Is Nothing, Nothing, [Enum].GetValues(EnumType))
    End Function

    Public Shared Function GetEnumType(element As DependencyObject) As Type
        Return CType(element.GetValue(EnumTypeProperty), Type)
    End Function

    Public Shared Sub SetEnumType(element As DependencyObject, value As Type)
        element.SetValue(EnumTypeProperty, value)
    End Sub

    Private Shared Sub OnEnumTypeChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim items As ItemsControl = TryCast(d, ItemsControl)
        ' Only ItemsControls are filled; clearing EnumType sets ItemsSource back to Nothing.
        If items IsNot Nothing Then items.ItemsSource = If(e.NewValue Is Nothing, Nothing, [Enum].GetValues(CType(e.NewValue, Type)))
    End Sub

End Class

''' <summary>
''' Shows an enum value by its Description attribute, else by its name.
''' </summary>
Public Class EnumToStringConverter
    Implements IValueConverter

    ''' <summary>
    ''' The converter holds no state, so one shared instance can serve every binding, for example
    ''' via x:Static.
    ''' </summary>
    Public Shared ReadOnly Instance As New EnumToStringConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then Return Nothing
        ' GetField finds a field only when ToString is a single member name. Combined flags such
        ' as "A, B", undefined numbers or non-enum values fall back to the plain ToString text.
        Dim field = value.GetType().GetField(value.ToString())
        Dim desc As DescriptionAttribute = If(field Is Nothing, Nothing, CType(Attribute.GetCustomAttribute(field, GetType(DescriptionAttribute)), DescriptionAttribute))
        Return If(desc Is Nothing, value.ToString(), desc.Description)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Binding.DoNothing tells the binding to leave the source unchanged, so a two-way binding
        ' never writes text back.
        Return Binding.DoNothing
    End Function

End Class
