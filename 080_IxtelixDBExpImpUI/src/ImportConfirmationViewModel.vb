Imports System.ComponentModel
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' View model of ImportConfirmationWindow. Import is enabled once an explicit confirmation, where
''' required, is given; the integrity options are shown only when the model carries them.
''' </summary>
Friend NotInheritable Class ImportConfirmationViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Backing field of IsConfirmed. It starts False, so CanImport stays False until the user
    ''' confirms, wherever the model requires explicit confirmation.
    ''' </summary>
    Private isConfirmedValue As Boolean

    ''' <summary>
    ''' The integrity flags are copied as Boolean values into this view model. Changes made through
    ''' the window therefore do not reach the model's IntegrityCheck object.
    ''' </summary>
    Public Sub New(confirmation As ImportConfirmationModel)
        If confirmation Is Nothing Then Throw New ArgumentNullException(NameOf(confirmation))
        Me.Confirmation = confirmation
        ' A model without IntegrityCheck hides the options. The three flags then keep their
        ' default of False.
        IsIntegrityCheckVisible = confirmation.IntegrityCheck IsNot Nothing
        If IsIntegrityCheckVisible Then
            AllowUntrustedConstraints = confirmation.IntegrityCheck.AllowUntrustedConstraints
            AllowImportWithReferentialViolations = confirmation.IntegrityCheck.AllowImportWithReferentialViolations
            RevalidateConstraintsAfterImport = confirmation.IntegrityCheck.RevalidateConstraintsAfterImport
        End If
        ' The lines are built once from LoadType. A later change to the model's LoadType does not
        ' update them.
        StrategyLines = CreateStrategyLines(confirmation.LoadType)
    End Sub

    Public ReadOnly Property Confirmation As ImportConfirmationModel

    Public ReadOnly Property Header As DumpHeader
        Get
            Return Confirmation.Header
        End Get
    End Property

    Public ReadOnly Property StrategyLines As List(Of String)

    Public ReadOnly Property IsIntegrityCheckVisible As Boolean
    Public Property AllowUntrustedConstraints As Boolean
    Public Property AllowImportWithReferentialViolations As Boolean
    Public Property RevalidateConstraintsAfterImport As Boolean

    ''' <summary>
    ''' The setter also announces CanImport, because CanImport is computed from this value and has
    ''' no setter of its own. Both events are raised even when the value is unchanged.
    ''' </summary>
    Public Property IsConfirmed As Boolean
        Get
            Return isConfirmedValue
        End Get
        Set(value As Boolean)
            isConfirmedValue = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(IsConfirmed)))
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(CanImport)))
        End Set
    End Property

    ''' <summary>
    ''' If RequiresExplicitConfirmation is False, this is True at once. If it is True, this stays
    ''' False until IsConfirmed is set to True.
    ''' </summary>
    Public ReadOnly Property CanImport As Boolean
        Get
            Return Not Confirmation.RequiresExplicitConfirmation OrElse IsConfirmed
        End Get
    End Property

    ''' <summary>
    ''' Overwrite, Update and AddIfMissing each get their own texts. Any other LoadType value falls
    ''' to the add-all-rows and regenerated-keys texts.
    ''' </summary>
    Private Shared Function CreateStrategyLines(loadType As LoadType) As List(Of String)
        Select Case loadType
            Case LoadType.Overwrite
                Return New List(Of String) From {GlobalStrings.MsgImportOverwriteReplacesData, GlobalStrings.MsgImportOverwriteDeletesTarget, GlobalStrings.MsgImportUndoWarning}
            Case LoadType.Update
                Return New List(Of String) From {GlobalStrings.MsgImportUpdateRows, GlobalStrings.MsgImportConflictAbort}
            Case LoadType.AddIfMissing
                Return New List(Of String) From {GlobalStrings.MsgImportInsertMissingRows, GlobalStrings.MsgImportKeepExistingRows, GlobalStrings.MsgImportConflictAbort}
            Case Else
                Return New List(Of String) From {GlobalStrings.MsgImportAddAllRows, GlobalStrings.MsgImportRegenerateKeys}
        End Select
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

End Class
