Imports System.Windows

''' <summary>
''' Zeigt, wann und von wem der Datensatz im DataContext zuletzt geändert wurde (DateEdited,
''' UserEdited).
''' </summary>
Partial Public Class InfoPanelControl

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This is public so owners can refresh the text. It runs automatically only when the
    ''' DataContext changes, so edits to the same object's properties are not shown until it is
    ''' called.
    ''' </summary>
    Public Sub UpdateInfos()
        Dim data As Object = DataContext
        If data Is Nothing Then
            txtInfo.Text = ""
            Return
        End If
        ' The properties are looked up by reflection on the runtime type. A missing property gives
        ' Nothing, which prints as empty.
        Dim dateProp = data.GetType().GetProperty("DateEdited")
        Dim userProp = data.GetType().GetProperty("UserEdited")
        Dim dateEdited As Object = If(dateProp Is Nothing, Nothing, dateProp.GetValue(data))
        Dim userEdited As Object = If(userProp Is Nothing, Nothing, userProp.GetValue(data))
        ' The values are formatted with the current culture. Trim removes the trailing spaces left
        ' by empty values, so with neither property the text is just "Geändert:".
        txtInfo.Text = $"Geändert: {dateEdited} {userEdited}".Trim()
    End Sub

    Private Sub InfoPanelControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        UpdateInfos()
    End Sub

End Class
