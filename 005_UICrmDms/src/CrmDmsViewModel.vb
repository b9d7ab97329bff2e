' Backs a customer-note screen for one address, together with a single attached document per note.
' Setting CurrentAddress reloads the address's notes, newest first. Each notification then
' cascades through the OnPropertyChanged override: SelCustomerNote, then DmsStore, then DmsFile,
' then ShowFileIcon and FileIcon. The file properties are not stored; they are recomputed from the
' selected note on every read. Three lazily built commands choose, remove and open the attachment,
' and each refreshes the cascade or depends on it.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Imaging
Imports Api
Imports Api.CrmDms
Imports Api.Address
Imports Ixtelix.Data

Public Class CrmDmsViewModel
  Inherits Ixtelix.Windows.Controls.Core.ViewModelBase

  Private WithEvents _selCustomerNote As CustomerNote
  Private _currentAddress As Address
  ''' <summary>
  ''' Because the field is WithEvents, assigning a new collection moves the AddingNew handler to
  ''' that instance.
  ''' </summary>
  Private WithEvents _customerNotes As CustomerNotes
  Private _CrmDmsManager As CrmDmsManager
  Private _App As Api.Application

  Sub New(app As Api.Application)
    If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
    _App = app
    _CrmDmsManager = _App.CrmDmsManager

    If CustomerNotes IsNot Nothing Then
      SelCustomerNote = CustomerNotes.FirstOrDefault
    End If
  End Sub

  Public ReadOnly Property CrmDmsManager As CrmDmsManager
    Get
      Return _CrmDmsManager
    End Get
  End Property

  Public ReadOnly Property App As Api.Application
    Get
      Return _App
    End Get
  End Property


  ''' <summary>
  ''' The current Address.
  ''' </summary>
  Public Property CurrentAddress() As Address
    Get
      Return _currentAddress
    End Get
    Set(value As Address)
      ' Equal values are ignored, so re-assigning the same address does not reload the notes.
      If Not Object.Equals(_currentAddress, value) Then
        OnPropertyChanging("CurrentAddress")
        _currentAddress = value
        OnPropertyChanged("CurrentAddress")
      End If
    End Set
  End Property

  Public ReadOnly Property CustomerNotes As CustomerNotes
    Get
      Return _customerNotes
    End Get
  End Property

  ''' <summary>
  ''' Stores a flag only; nothing in this class reads it.
  ''' </summary>
  Public Property SkipCurrentChanged As Boolean = False

  Public Property SelCustomerNote As Api.CrmDms.CustomerNote
    Get
      Return _selCustomerNote
    End Get
    Set(value As Api.CrmDms.CustomerNote)
      If Not Object.Equals(_selCustomerNote, value) Then
        _selCustomerNote = value
        OnPropertyChanged("SelCustomerNote")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Returns the store's first entry, so only one attachment per note is surfaced. It returns
  ''' Nothing when no note is selected or the note has no store.
  ''' </summary>
  Public ReadOnly Property DmsFile As DmsFile
    Get
      If DmsStore Is Nothing Then
        Return Nothing
      Else
        Return DmsStore.FirstOrDefault
      End If

    End Get
  End Property

  Public ReadOnly Property DmsStore As DmsStore
    Get
      If SelCustomerNote Is Nothing Then Return Nothing
      Return SelCustomerNote.DmsStore
    End Get
  End Property

  Public ReadOnly Property ShowFileIcon As Boolean
    Get
      Return DmsFile IsNot Nothing
    End Get
  End Property

  Public ReadOnly Property FileIcon As BitmapSource
    Get
      If DmsFile Is Nothing Then Return Nothing
      ' The bitmap is rebuilt on every read; nothing caches it here.
      Return DmsFileHelper.GetIconBitMapSource(DmsFile)
    End Get
  End Property

  Private Sub _customerNotes_AddingNew(sender As Object, e As AddingNewEventArgs) Handles _customerNotes.AddingNew
    ' CurrentAddress is non-null here, because _customerNotes only exists while an address is set
    ' and is cleared with it.
    Dim note = New CustomerNote With {.AdrKey = CurrentAddress.Key, .CreateDate = Date.Now}
    e.NewObject = note
  End Sub

  Friend Sub SetAdrKey()
    If SelCustomerNote Is Nothing OrElse CurrentAddress Is Nothing Then Exit Sub
    ' Only notes without an address key are filled in, so existing notes keep their priority and
    ' dates.
    If SelCustomerNote.AdrKey = Nothing Then
      SelCustomerNote.AdrKey = CurrentAddress.Key
      ' A NoteOrCrm of Nothing is compared as the enum's default value. Priorities flagged for
      ' other types are skipped even if they are marked as default.
      Dim defaultPrio = App.CrmDmsManager.NotePrios.FirstOrDefault(Function(NotePrio) NotePrio.IsDefault AndAlso (NotePrio.NoteOrCrm.GetValueOrDefault() = PriorityType.Note OrElse NotePrio.NoteOrCrm.GetValueOrDefault() = PriorityType.CRM_Note))
      If defaultPrio IsNot Nothing Then
        SelCustomerNote.NotePrioKey = defaultPrio.Key
      End If
      SelCustomerNote.DateAsValid = Date.Today
      SelCustomerNote.DateValidUntil = Date.Today
      SelCustomerNote.CreateDate = DateTime.Now
    End If
  End Sub

  ''' <summary>
  ''' es wird die geänderte Datei nicht erkannt wegen der cache, darum:
  ''' </summary>
  Friend Sub RefreshDmsFile()
    ' Raising DmsStore re-reads the file through the cascade in OnPropertyChanged.
    OnPropertyChanged("DmsStore")
  End Sub

  Private _ChoseDmsFile As ICommand
  Public ReadOnly Property ChoseDmsFileCommand As ICommand
    Get
      ' Each command is built on first access and then reused.
      If _ChoseDmsFile Is Nothing Then
        _ChoseDmsFile = New Ixtelix.UserManagement.Api.UMRelayCommand(Of Object)(Me.GetType.Name,
          Sub(win As Object) ChoseDmsFile(TryCast(win, Window)),
          Function(win)
            ' CanExecute needs both a command parameter and a selected note.
            If win Is Nothing Then Return False
            If SelCustomerNote Is Nothing Then Return False
            Return True
          End Function, NameOf(ChoseDmsFileCommand))
      End If
      Return _ChoseDmsFile
    End Get
  End Property

  Private Sub ChoseDmsFile(win As Window)
    ' The note must be saved first; if TrySave fails, the dialog is not shown.
    If DmsFileHelper.TrySave(SelCustomerNote, win) Then
      DmsFileHelper.DmsFileDialog(SelCustomerNote)
      RefreshDmsFile()

    End If

  End Sub

  Private _RemoveDmsFile As ICommand
  <DisplayName("Anhänge Entfernen Dms")>
  Public ReadOnly Property RemoveDmsFileCommand As ICommand
    Get
      If _RemoveDmsFile Is Nothing Then
        _RemoveDmsFile = New Ixtelix.UserManagement.Api.UMRelayCommand(Me.GetType.Name,
          Sub() RemoveDmsFile(),
          Function()
            If DmsFile Is Nothing Then Return False
            Return True
          End Function, NameOf(RemoveDmsFileCommand))
      End If
      Return _RemoveDmsFile
    End Get
  End Property

  Private Sub RemoveDmsFile()
    If Me.DmsFile IsNot Nothing Then
      Dim res = MessageBox.Show("Sind Sie sicher, dass Sie den Anhang unwiderruflich löschen möchten!", "CRM", MessageBoxButton.YesNo, MessageBoxImage.Exclamation)
      ' The file is removed and the store saved only on Yes. ShowFileIcon is raised whatever the
      ' answer.
      If res = MessageBoxResult.Yes Then
        SelCustomerNote.DmsStore.Remove(Me.DmsFile)
        SelCustomerNote.DmsStore.Save(False)
      End If
      OnPropertyChanged("ShowFileIcon")
    End If
  End Sub

  Private _OpenDmsFile As ICommand
  <DisplayName("Anhänge öffnen Dms")>
  Public ReadOnly Property OpenDmsFileCommand As ICommand
    Get
      If _OpenDmsFile Is Nothing Then
        _OpenDmsFile = New Ixtelix.UserManagement.Api.UMRelayCommand(Me.GetType.Name,
          Sub() OpenDmsFile(),
          Function()
            If DmsFile Is Nothing Then Return False
            Return True
          End Function, NameOf(OpenDmsFileCommand))
      End If
      Return _OpenDmsFile
    End Get
  End Property

  Private Sub OpenDmsFile()
    DmsFileHelper.Open(DmsFile)
  End Sub

  ''' <summary>
  ''' CallerMemberName fills propertyName when a property calls this without an argument.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
    Select Case propertyName
      Case NameOf(CurrentAddress)
        If CurrentAddress IsNot Nothing Then
          ' For key 42, the filter is "[AdrKey] = '42'", sorted by CreateDate descending.
          _customerNotes = New CustomerNotes(CrmDmsManager, True)
          _customerNotes.Select($"[AdrKey] = '{CurrentAddress.Key.ToString}'", "CreateDate DESC")
        Else
          _customerNotes = Nothing
        End If
        OnPropertyChanged(NameOf(CustomerNotes))
        ' SelCustomerNote is re-announced but not changed. Its notification recurses into the
        ' SelCustomerNote case, which refreshes DmsStore and DmsFile again.
        OnPropertyChanged(NameOf(SelCustomerNote))
        OnPropertyChanged(NameOf(DmsFile))
        OnPropertyChanged(NameOf(ShowFileIcon))

      Case NameOf(SelCustomerNote)
        RefreshDmsFile()
      Case NameOf(DmsStore)
        OnPropertyChanged(NameOf(DmsFile))
      Case NameOf(DmsFile)
        OnPropertyChanged(NameOf(ShowFileIcon))
        OnPropertyChanged(NameOf(FileIcon))

    End Select

    ' The base notification is raised after the dependent ones, for every property name, including
    ' those without a case.
    MyBase.OnPropertyChanged(propertyName)
  End Sub

End Class
