Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Data.Core

''' <summary>
''' Dialog für die Datenbankverbindung (SQL Server oder ODBC), den UIHelper.TryGetDataConnectionStringFromUser
''' zeigt. Die Felder schreiben über DbConnectionStringHelper in die Verbindungszeichenfolge, die auch
''' direkt bearbeitet werden kann (z.B. Driver={...} für ODBC).
''' </summary>
Partial Public Class ConnectionWindow

    ''' <summary>
    ''' Set while code itself writes to the fields or to the connection string. Those writes raise
    ''' the same change events as typing, so this flag stops the fields and the string from
    ''' rewriting each other in a loop.
    ''' </summary>
    Private _updating As Boolean

    Public Sub New(provider As ProviderName, connectionString As String)
        InitializeComponent()
        ' The combo box and the string are set under the guard, so neither change handler reacts
        ' yet. ReadFields then fills the fields once from the final string.
        _updating = True
        cboProvider.SelectedIndex = If(provider = ProviderName.Odbc, 1, 0)
        txtConnStr.Text = connectionString
        _updating = False
        ReadFields()
    End Sub

    Public ReadOnly Property Provider As ProviderName
        Get
            ' Only index 1 means ODBC. Index 0, and -1 when nothing is selected, both give Sql.
            Return If(cboProvider.SelectedIndex = 1, ProviderName.Odbc, ProviderName.Sql)
        End Get
    End Property

    Public ReadOnly Property ConnectionString As String
        Get
            Return txtConnStr.Text
        End Get
    End Property

    ''' <summary>
    ''' Füllt die Felder aus der Verbindungszeichenfolge.
    ''' </summary>
    Private Sub ReadFields()
        Dim helper As DbConnectionStringHelper = CreateHelper()
        ' If the string cannot be parsed, the fields keep their values, so the user can go on
        ' typing a half-finished string.
        If helper Is Nothing Then Return
        ' Without the guard, each field assignment would fire Field_Changed. WriteFields would
        ' then rebuild the string from fields that are only partly filled.
        _updating = True
        txtServer.Text = helper.DbServer
        txtDatabase.Text = helper.Database
        chkTrusted.IsChecked = helper.IsTrusted
        txtUser.Text = helper.UserName
        pwdPassword.Password = helper.Password
        _updating = False
    End Sub

    ''' <summary>
    ''' Schreibt die Felder in die Verbindungszeichenfolge.
    ''' </summary>
    Private Sub WriteFields()
        ' Ignores field changes made by ReadFields.
        If _updating Then Return
        ' The helper starts from the current string, not an empty one, and the field values are
        ' then written over it.
        Dim helper As DbConnectionStringHelper = CreateHelper()
        If helper Is Nothing Then Return
        helper.DbServer = txtServer.Text
        helper.Database = txtDatabase.Text
        ' The first = assigns and the second compares, so IsTrusted gets whether the box is
        ' checked.
        helper.IsTrusted = chkTrusted.IsChecked = True
        helper.UserName = txtUser.Text
        helper.Password = pwdPassword.Password
        ' Keeps txtConnStr_TextChanged from reading back the values that were just written.
        _updating = True
        txtConnStr.Text = helper.ConnectionString
        _updating = False
    End Sub

    ''' <summary>
    ''' Nothing, solange die Zeichenfolge nicht lesbar ist.
    ''' </summary>
    Private Function CreateHelper() As DbConnectionStringHelper
        Try
            ' The provider selected at this moment decides how the string is parsed.
            Return New DbConnectionStringHelper(Provider, txtConnStr.Text)
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' One handler serves every field control, so each keystroke or click rebuilds the whole
    ''' connection string.
    ''' </summary>
    Private Sub Field_Changed(sender As Object, e As RoutedEventArgs) Handles txtServer.TextChanged, txtDatabase.TextChanged, txtUser.TextChanged, pwdPassword.PasswordChanged, chkTrusted.Click
        WriteFields()
    End Sub

    Private Sub txtConnStr_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtConnStr.TextChanged
        ' Only the user's own edits of the string refresh the fields.
        If Not _updating Then ReadFields()
    End Sub

    Private Sub cboProvider_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboProvider.SelectionChanged
        If _updating Then Return
        ' Die Schlüsselwörter unterscheiden sich je Provider, daher wird neu aufgebaut.
        _updating = True
        txtConnStr.Text = ""
        _updating = False
        WriteFields()
    End Sub

    Private Sub cmdTest_Click(sender As Object, e As RoutedEventArgs) Handles cmdTest.Click
        Dim connEx As Exception = Nothing
        ' TestConnection reports the cause of a failure through connEx. When connEx is Nothing,
        ' the message shows the prefix alone.
        If DbProviderExtensions.TestConnection(Provider, ConnectionString, connEx) Then
            MessageBox.Show("Die Verbindung ist in Ordnung.", Title, MessageBoxButton.OK, MessageBoxImage.Information)
        Else
            MessageBox.Show("Keine Verbindung: " & If(connEx Is Nothing, "", connEx.Message), Title, MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As RoutedEventArgs) Handles cmdOk.Click
        ' An empty string leaves the dialog open with no message. Setting DialogResult closes a
        ' window that was opened with ShowDialog.
        If String.IsNullOrWhiteSpace(ConnectionString) Then Return
        DialogResult = True
    End Sub

End Class
