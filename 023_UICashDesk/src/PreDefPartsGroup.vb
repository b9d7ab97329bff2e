Imports Ixtelix.Data
Imports System.ComponentModel

''' <summary>
''' PreDefPartsGroups for CheckOutRegisterControl in CashDeskControl.
''' </summary>
Public Class PreDefPartsGroup
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Only IsSelected raises PropertyChanged; the other values change silently for bindings.
    ''' </summary>
    Private _preDefPartsList As IDataTableObject
    Private _groupName As String
    Private _partGrpPic As Byte()
    Private _isSelected As Boolean

    ''' <summary>
    ''' Initializes a new instance of the <see cref="PreDefPartsGroup"/> class.
    ''' </summary>
    ''' <param name="GroupName">Name of the Parts Group.</param>
    ''' <param name="partGrpPic">Part Group image.</param>
    ''' <param name="preDefPartsList">List of the predefined parts of the Parts Group.</param>
    Public Sub New(groupName As String, partGrpPic As Byte(), preDefPartsList As IDataTableObject)
        ' Values are stored as given, without null checks or change notifications.
        Me._groupName = groupName
        Me._partGrpPic = partGrpPic
        Me._preDefPartsList = preDefPartsList
    End Sub

    ''' <summary>
    ''' Gets or sets the groupName.
    ''' </summary>
    ''' <value>
    ''' The Parts Groupname.
    ''' </value>
    Public Property GroupName() As String
        Get
            Return _groupName
        End Get
        Set(ByVal value As String)

            ' VB string equality treats Nothing and "" as equal, so setting "" over Nothing
            ' keeps Nothing.
            If GroupName = value Then Return

            _groupName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the partGrpPic.
    ''' </summary>
    ''' <value>
    ''' The Parts Group image as Byte.
    ''' </value>
    Public Property PartGrpPic() As Byte()
        Get
            Return _partGrpPic
        End Get
        Set(ByVal value As Byte())

            ' Object.Equals compares array references, so a new array with the same bytes is
            ' still stored.
            If Equals(_partGrpPic, value) Then Return

            _partGrpPic = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the preDefPartsList.
    ''' </summary>
    ''' <value>
    ''' The IDataTableObject containing the predefined parts of the group.
    ''' </value>
    Public Property PreDefPartsList() As IDataTableObject
        Get
            Return _preDefPartsList
        End Get
        Set(ByVal value As IDataTableObject)
            ' Always assigns, even when the same object is passed again.
            _preDefPartsList = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the PartsGroup is selected.
    ''' </summary>
    ''' <value>
    ''' value for selection.
    ''' </value>
    Public Property IsSelected() As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal value As Boolean)
            ' Raises PropertyChanged only on a real change, so re-setting the same value
            ' triggers no update.
            If _isSelected <> value Then
                _isSelected = value
                OnPropertyChanged("IsSelected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' ToString. PartsGroupName.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        ' Lets lists without a template show the group name; returns Nothing when no name was
        ' given.
        Return Me.GroupName
    End Function

#Region "PropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the <see cref="PropertyChanged" /> event.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        ' RaiseEvent does nothing when no handler is attached.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region


End Class
