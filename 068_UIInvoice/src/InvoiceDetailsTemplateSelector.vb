' Chooses the cell template for each invoice detail row from its line type, and supplies two
' display converters for the detail grid. SelectTemplate first fills any unset type-specific
' template with DefaultTemplate in read-only mode or DefaultEditingTemplate otherwise. It then
' picks by LineType, and article-search rows are split further on whether the row is new.
' LineTypeConverter shows a line type as its short name, and ZeroToEmptyConverter hides zero
' amounts while turning non-numeric input back into zero.
Imports System.Windows
Imports System.Windows.Data
Imports Api.Invoice
Imports Ixtelix.Windows.Controls
Imports System.Windows.Controls

Public Class InvoiceDetailsTemplateSelector
    Inherits DataTemplateSelector

    ''' <summary>
    ''' Decides both which fallback fills unset templates and which default a row of unknown line
    ''' type gets.
    ''' </summary>
    Property Mode As Mode

    Property TextTemplate As DataTemplate

    Property ArticleSearchTemplate As DataTemplate

    Property ArticleSearchNewTemplate As DataTemplate

    Property ArticleManualTemplate As DataTemplate

    Property ObjectItemTemplate As DataTemplate

    Property DefaultTemplate As DataTemplate

    Property DefaultEditingTemplate As DataTemplate


    ''' <summary>
    ''' Fallback filling writes to the properties themselves, so an unset template is fixed by the
    ''' Mode seen on the first call, and switching Mode later does not refill it. Items that are not
    ''' DocDetail, including Nothing, always get DefaultTemplate whatever the Mode.
    ''' </summary>
    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        If item IsNot Nothing AndAlso TypeOf item Is DocDetail Then
            Dim cell = DirectCast(item, DocDetail)

            If Mode = Api.Invoice.Mode.ReadOnly Then
                If TextTemplate Is Nothing Then TextTemplate = DefaultTemplate
                If ArticleSearchTemplate Is Nothing Then ArticleSearchTemplate = DefaultTemplate
                If ArticleSearchNewTemplate Is Nothing Then ArticleSearchNewTemplate = DefaultTemplate
                If ArticleManualTemplate Is Nothing Then ArticleManualTemplate = DefaultTemplate
                If ObjectItemTemplate Is Nothing Then ObjectItemTemplate = DefaultTemplate
            Else
                If TextTemplate Is Nothing Then TextTemplate = DefaultEditingTemplate
                If ArticleSearchTemplate Is Nothing Then ArticleSearchTemplate = DefaultEditingTemplate
                If ArticleSearchNewTemplate Is Nothing Then ArticleSearchNewTemplate = DefaultEditingTemplate
                If ArticleManualTemplate Is Nothing Then ArticleManualTemplate = DefaultEditingTemplate
                If ObjectItemTemplate Is Nothing Then ObjectItemTemplate = DefaultEditingTemplate
            End If

            Select Case cell.LineType
                Case LineType.Text
                    Return TextTemplate
                Case LineType.ArticleSearch
                    ' Example: a newly added article-search row (IsNew True) gets
                    ' ArticleSearchNewTemplate, and an existing one gets ArticleSearchTemplate.
                    If cell.IsNew Then
                        Return ArticleSearchNewTemplate
                    Else
                        Return ArticleSearchTemplate
                    End If
                Case LineType.ArticleManual
                    Return ArticleManualTemplate
                Case LineType.ObjectItem
                    Return ObjectItemTemplate
                ' Line types outside the four handled here use the Mode-dependent default
                ' directly.
                Case Else
                    If Mode = Api.Invoice.Mode.ReadOnly Then
                        Return DefaultTemplate
                    Else
                        Return DefaultEditingTemplate
                    End If
            End Select
        End If

        Return DefaultTemplate
    End Function

End Class

<ValueConversion(GetType(Integer), GetType(String))>
Public Class LineTypeConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            Return value
        End If
        ' Integers are cast to LineType so that stored numeric codes display the same way as enum
        ' values; anything else is shown unchanged.
        If TypeOf value Is LineType OrElse TypeOf value Is Integer Then
            Return CType(value, LineType).GetLineTypeShortName
        Else
            Return value
        End If
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class

<ValueConversion(GetType(Double), GetType(String))>
Public Class ZeroToEmptyConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            Return value
        End If

        ' Example: 0 or 0.0 displays as an empty cell, while 12.5 is passed through unchanged.
        If CDbl(value) = 0 Then
            Return String.Empty
        End If

        Return value
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Non-numeric text such as "abc" goes back to the source as 0; numeric text and Nothing
        ' are returned as they are for the binding to convert.
        If value IsNot Nothing AndAlso IsNumeric(value) = False Then
            Return 0
        End If

        Return value
    End Function
End Class
