' View model for managing companies and their financial years on top of a BaseDataManager, which
' must be supplied. It starts with the company and financial year matching the application's
' current numbers. Every change of SelCompany reloads SelCompanyLogo before listeners hear of the
' company change. The add methods reuse a pending unsaved entry, while the remove commands ask for
' confirmation and save the collection straight away. The logo commands either read an image file
' into bytes or clear it, and all commands are created lazily on first access and cached in their
' backing fields.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Api.base

Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common.GlobalStrings


Public Class ClientManagementViewModel
    Implements INotifyPropertyChanged

    '
    ' Main View Model
    '
    Public Sub New(manager As Api.Base.BaseDataManager)

        If manager Is Nothing Then
            Throw New ArgumentNullException(NameOf(manager))
        End If
        Me._BaseDataManager = manager

        ' Setting SelCompany here already loads the company's logo through OnPropertyChanged.
        ' FindItem is given the property name to match and the application's current number.
        SelCompany = BaseDataManager.Companies.FindItem("CompanyNr", BaseDataManager.Application.CompanyNr)
        ' The year is looked up in BaseDataManager.FinYears, not in SelCompany.FinYears.
        SelFinYear = BaseDataManager.FinYears.FindItem("FinYearNr", BaseDataManager.Application.FinYearNr)

    End Sub

    Private _BaseDataManager As Api.Base.BaseDataManager

    Public ReadOnly Property BaseDataManager As Api.Base.BaseDataManager
        Get
            Return _BaseDataManager
        End Get
    End Property

    Private _selCompany As Api.Base.Company
    Public Property SelCompany As Api.Base.Company
        Get
            Return _selCompany
        End Get
        Set(value As Api.Base.Company)
            ' Assigning the same company again raises no event and does not reload the logo.
            If Not Equals(_selCompany, value) Then
                _selCompany = value
                OnPropertyChanged(NameOf(SelCompany))
            End If
        End Set
    End Property

    Private _selFinYear As Api.Base.FinYear
    Public Property SelFinYear As Api.Base.FinYear
        Get
            Return _selFinYear
        End Get
        Set(value As Api.Base.FinYear)
            If Not Equals(_selFinYear, value) Then
                _selFinYear = value
                OnPropertyChanged(NameOf(SelFinYear))
            End If
        End Set
    End Property

    Private _selCompanyLogo As Byte()
    Public Property SelCompanyLogo As Byte()
        Get
            Return _selCompanyLogo
        End Get
        Set(value As Byte())
            ' Equals on arrays compares references, so every newly read array raises a change even
            ' when its bytes match the old ones.
            If Not Equals(_selCompanyLogo, value) Then
                _selCompanyLogo = value
                OnPropertyChanged(NameOf(SelCompanyLogo))
            End If
        End Set
    End Property

    Friend Sub AddCompany()

        UIServices.SetBusyState()
        ' An unsaved company already in the list is selected again instead of adding a second one,
        ' so repeated calls leave a single pending entry.
        Dim newCompany As Api.Base.Company = BaseDataManager.Companies.FirstOrDefault(Function(itm) itm.IsNew)
        If newCompany Is Nothing Then
            SelCompany = BaseDataManager.Companies.AddNew()
        Else
            SelCompany = newCompany
        End If

    End Sub

    Friend Sub AddFinYear()

        ' Financial years are added to the selected company's list, so nothing happens without a
        ' selection.
        If SelCompany Is Nothing Then
            Exit Sub
        End If

        UIServices.SetBusyState()
        ' As with companies, a pending unsaved year is reselected rather than duplicated.
        Dim newFinYear As Api.Base.FinYear = SelCompany.FinYears.FirstOrDefault(Function(itm) itm.IsNew)
        If newFinYear Is Nothing Then
            SelFinYear = SelCompany.FinYears.AddNew()
            ' The new year starts at the date GetNextFinPeriodStart returns and ends the day
            ' before the same date one year later. For example, a start on the first of a month
            ' gives an end on the last day of the preceding month, a year on.
            SelFinYear.DateBeg = SelCompany.GetNextFinPeriodStart()
            SelFinYear.DateEnd = SelFinYear.DateBeg.AddYears(1).AddDays(-1)
        Else
            SelFinYear = newFinYear
        End If

    End Sub
    Private _RemoveCompany As ICommand
    <DisplayName("Firma Entfernen")>
    Public ReadOnly Property RemoveCompanyCommand As ICommand
        Get
            If (_RemoveCompany Is Nothing) Then
                ' The command is created once on first access. It can execute only when a company
                ' is selected and that company is already saved.
                _RemoveCompany = New UMRelayCommand(Me.GetType().Name, Sub() RemoveCompany(),
                                                                       Function() If(SelCompany Is Nothing, False, If(SelCompany.IsNew, False, True)), "RemoveCompanyCommand")
            End If
            Return _RemoveCompany
        End Get
    End Property
    Private Sub RemoveCompany()
        If SelCompany Is Nothing OrElse SelCompany.IsNew Then Exit Sub
        UIServices.SetBusyState()
        ' A company that still has financial years is not removed; the user gets an information
        ' message instead.
        If SelCompany.FinYears.Count > 0 Then
            MessageBox.Show(BaseDataStrings.MsgTxtCannotDeleteCompany, BaseDataStrings.MsgTiltleCompany, MessageBoxButton.OK, MessageBoxImage.Information)
            Exit Sub
        End If
        Dim result As MessageBoxResult = MessageBox.Show(
                                    MsgQuestionAreYouDelete & vbNewLine &
                                    SelCompany.ToString, BaseDataStrings.MsgTiltleCompany,
                                    MessageBoxButton.YesNo, MessageBoxImage.Question)
        If result = MessageBoxResult.Yes Then
            ' The removal is saved to the collection at once rather than waiting for a later save.
            BaseDataManager.Companies.Remove(SelCompany)
            BaseDataManager.Companies.Save()
        End If
    End Sub

    Private _RemoveFinYear As ICommand
    <DisplayName("Finanzjahr Entfernen")>
    Public ReadOnly Property RemoveFinYearCommand As ICommand
        Get
            If (_RemoveFinYear Is Nothing) Then
                ' The command is enabled only when a company is selected together with a financial
                ' year that is already saved.
                _RemoveFinYear = New UMRelayCommand(Me.GetType().Name, Sub() RemoveFinYear(),
                                                                       Function() If(SelCompany Is Nothing, False, If(SelFinYear Is Nothing, False, If(SelFinYear.IsNew, False, True))), "RemoveFinYearCommand")
            End If
            Return _RemoveFinYear
        End Get
    End Property
    Private Sub RemoveFinYear()
        If SelCompany Is Nothing OrElse SelFinYear Is Nothing OrElse SelFinYear.IsNew Then Exit Sub
        UIServices.SetBusyState()
        Dim result As MessageBoxResult = MessageBox.Show(
                                    MsgQuestionAreYouDelete & vbNewLine &
                                    SelFinYear.ToString, BaseDataStrings.MsgTiltleCompany,
                                    MessageBoxButton.YesNo, MessageBoxImage.Question)
        If result = MessageBoxResult.Yes Then
            ' The year is removed from the selected company's list, and that list is saved
            ' immediately.
            SelCompany.FinYears.Remove(SelFinYear)
            SelCompany.FinYears.Save()
        End If
    End Sub
    Private _OpenFileExplorer As ICommand
    Public ReadOnly Property OpenFileExplorerCommand As ICommand
        Get
            If (_OpenFileExplorer Is Nothing) Then
                _OpenFileExplorer = New UMRelayCommand(Me.GetType().Name, Sub() OpenFileExplorer(),
                                                                       Function() True, NameOf(OpenFileExplorerCommand))
            End If
            Return _OpenFileExplorer
        End Get
    End Property
    Private Sub OpenFileExplorer()
        ' Dialog zur Auswahl des Bildes öffnen
        Dim openFileDialog As New Microsoft.Win32.OpenFileDialog()
        openFileDialog.Filter = "Image Files (*.jpg; *.jpeg; *.gif; *.bmp; *.png; *.tiff; ; *.tif) |*.jpg; *.jpeg; *.gif; *.bmp; *.png; *.tiff; *.tif"
        ' Setze das Anfangsverzeichnis auf den aktuellen Benutzerordner
        openFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' Cancelling the dialog leaves the logo unchanged.
        If openFileDialog.ShowDialog() = True Then
            Try
                ' Bild in ein Byte-Array einlesen
                Dim imageBytes() As Byte = File.ReadAllBytes(openFileDialog.FileName)
                ' For a saved company the file is written through CompanyLogoWrite and then read
                ' back, so SelCompanyLogo holds what the company returns. For an unsaved company
                ' the bytes are only kept in SelCompanyLogo and nothing is written.
                If Not SelCompany.IsNew Then
                    ' Speichere das Bild für das aktuelle Unternehmen
                    SelCompany.CompanyLogoWrite(imageBytes)
                    SelCompanyLogo = SelCompany.CompanyLogoRead()
                    MessageBox.Show("Das Firmenlogo wurde erfolgreich gespeichert.", "Gespartes Logo", MessageBoxButton.OK, MessageBoxImage.Information)
                Else
                    SelCompanyLogo = imageBytes
                End If
            Catch ex As Exception
                ' Errors from reading the file or writing the logo end up here and are shown with
                ' the full exception text.
                MessageBox.Show($"Fehler beim Speichern des Logo: {ex}", "Fehler", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        End If
    End Sub
    Private _DeleteLogo As ICommand

    Public ReadOnly Property DeleteLogoCommand As ICommand
        Get
            If (_DeleteLogo Is Nothing) Then
                ' The command is enabled whenever a logo is held, including bytes picked for an
                ' unsaved company.
                _DeleteLogo = New UMRelayCommand(Me.GetType().Name, Sub() DeleteLogo(),
                                                                       Function() If(SelCompanyLogo Is Nothing, False, True), NameOf(DeleteLogoCommand))
            End If
            Return _DeleteLogo
        End Get
    End Property
    Private Sub DeleteLogo()
        ' For an unsaved company nothing is written, and the bytes held in SelCompanyLogo stay as
        ' they are.
        If SelCompany.IsNew Then
            Exit Sub
        End If
        ' Frage nach, ob das Logo wirklich gelöscht werden soll
        Dim result As MessageBoxResult = MessageBox.Show("Sind Sie sicher, dass Sie das Firmenlogo löschen wollen?", "Logo-Löschung bestätigen", MessageBoxButton.YesNo, MessageBoxImage.Question)
        If result = MessageBoxResult.No Then
            Exit Sub ' Wenn "Nein" ausgewählt wurde, keine Löschung durchführen
        End If
        ' Nothing is passed to CompanyLogoWrite, and then the local copy is cleared, which also
        ' disables DeleteLogoCommand.
        SelCompany.CompanyLogoWrite(Nothing)
        SelCompanyLogo = Nothing
    End Sub


    Private Sub OnPropertyChanged(propertyName As String)
        ' A SelCompany change first refreshes SelCompanyLogo, which raises its own event, so the
        ' logo notification arrives before the company notification. A missing or unsaved company
        ' gets no logo.
        Select Case propertyName
            Case NameOf(SelCompany)
                If SelCompany IsNot Nothing AndAlso Not SelCompany.IsNew Then
                    SelCompanyLogo = SelCompany.CompanyLogoRead()
                Else
                    SelCompanyLogo = Nothing
                End If
        End Select
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


End Class
