' Keeps the filter criteria (invoice run number, document and invoice numbers, a date range and a
' not-exported flag) and stores them in the application's user settings. The constructor restores
' the last saved values. Each setter raises change notifications only when the value really
' differs. The overridden OnPropertyChanged writes the changed value to settings and saves at
' once, before passing the notification to the base class. So every effective edit survives a
' restart without any separate save step.
Imports Ixtelix.Windows.Controls.Core

Public Class FilterSettingsViewModel
    Inherits ViewModelBase

    Private _InvoiceRunNr As Integer
    Private _DocNr As String
    Private _InvNr As String
    Private _DateFrom As Date?
    Private _DateTo As Date?
    Private _OnlyNotExported As Boolean

    ''' <summary>
    ''' Values are assigned through the properties, not the fields, so any restored value that
    ''' differs from the field default (for example run number 5 against 0) raises notifications and
    ''' is written back to settings.
    ''' </summary>
    Sub New()
        InvoiceRunNr = My.Settings.LastInvoiceRunNr
        DocNr = My.Settings.LastDocNr
        InvNr = My.Settings.LastInvNr
        ' Date.MinValue serves as the "no date" marker. A stored MinValue becomes an empty Date?,
        ' and any other stored date is restored unchanged.
        DateFrom = If(My.Settings.LastDateFrom = Date.MinValue, New Date?(), My.Settings.LastDateFrom)
        DateTo = If(My.Settings.LastDateTo = Date.MinValue, New Date?(), My.Settings.LastDateTo)
        OnlyNotExported = My.Settings.LastOnlyNotExported
    End Sub

    Public Property InvoiceRunNr As Integer
        Get
            Return _InvoiceRunNr
        End Get
        Set(value As Integer)
            If _InvoiceRunNr <> value Then
                OnPropertyChanging()
                _InvoiceRunNr = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property DocNr As String
        Get
            Return _DocNr
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so changing from Nothing to an
            ' empty string raises no notification and saves nothing.
            If _DocNr <> value Then
                OnPropertyChanging()
                _DocNr = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property InvNr As String
        Get
            Return _InvNr
        End Get
        Set(value As String)
            If _InvNr <> value Then
                OnPropertyChanging()
                _InvNr = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property DateFrom As Date?
        Get
            Return _DateFrom
        End Get
        Set(value As Date?)
            ' Object.Equals is used because <> on nullable dates yields Nothing when either side
            ' is empty, which would make the If skip the change. Here, empty equals empty and
            ' differs from any date.
            If Not Object.Equals(_DateFrom, value) Then
                OnPropertyChanging()
                _DateFrom = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property DateTo As Date?
        Get
            Return _DateTo
        End Get
        Set(value As Date?)
            If Not Object.Equals(_DateTo, value) Then
                OnPropertyChanging()
                _DateTo = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property OnlyNotExported As Boolean
        Get
            Return _OnlyNotExported
        End Get
        Set(value As Boolean)
            If _OnlyNotExported <> value Then
                OnPropertyChanging()
                _OnlyNotExported = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An empty or whitespace name skips both the save and the base notification. A name not listed
    ''' in the Select still reaches the base.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)

        If Not String.IsNullOrWhiteSpace(propertyName) Then
            Select Case propertyName
                Case "InvoiceRunNr"
                    My.Settings.LastInvoiceRunNr = InvoiceRunNr
                    ' Saving after every change writes the settings file once per edited property.
                    My.Settings.Save()

                Case "DocNr"
                    My.Settings.LastDocNr = DocNr
                    My.Settings.Save()

                Case "InvNr"
                    My.Settings.LastInvNr = InvNr
                    My.Settings.Save()

                Case "DateFrom"
                    If DateFrom.HasValue Then
                        My.Settings.LastDateFrom = DateFrom.Value
                    Else
                        ' The setting is a plain Date, so Nothing stores Date.MinValue, and on
                        ' the next start the constructor restores that value as an empty date.
                        My.Settings.LastDateFrom = Nothing
                    End If
                    My.Settings.Save()

                Case "DateTo"
                    If DateTo.HasValue Then
                        My.Settings.LastDateTo = DateTo.Value
                    Else
                        My.Settings.LastDateTo = Nothing
                    End If
                    My.Settings.Save()

                Case "OnlyNotExported"
                    My.Settings.LastOnlyNotExported = OnlyNotExported
                    My.Settings.Save()

            End Select

            ' Listeners are notified only after the setting has been saved.
            MyBase.OnPropertyChanged(propertyName)
        End If
    End Sub

End Class
