Imports Api.Common
Imports Ixtelix.Data

''' <summary>
''' Manager of the CRM notes (each note holds its attachments) and the note lookup lists (types, priorities,
''' actions). Each table collection is created on first access and cached under its name.
''' </summary>
<System.ComponentModel.DisplayName("CrmDmsManager")>
<Global.System.ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class CrmDmsManager
    Inherits BaseManager(Of Global.Gallanix.Dal.GallanixDataSet)
    Implements ICrmDmsManager

    Public Sub New(application As IApplication)
        ' The data set from GallanixDataSet.GetInstance is handed to the base and reached below as
        ' DS.
        MyBase.New(Global.Gallanix.Dal.GallanixDataSet.GetInstance)
        _application = application
    End Sub

    Private _application As IApplication
    Public ReadOnly Property [Application] As IApplication Implements ICrmDmsManager.Application
        Get
            Return _application
        End Get
    End Property

    ''' <summary>
    ''' CurrentUser, CompanyNr and FinYearNr keep nothing in this class. They read and write
    ''' straight through to DS, so a change made here is visible to anything else that uses that
    ''' data set.
    ''' </summary>
    Public Property CurrentUser As String Implements ICrmDmsManager.CurrentUser
        Get
            Return DS.CurrentUser
        End Get
        Set(value As String)
            DS.CurrentUser = value
        End Set
    End Property

    Public Property CompanyNr As Integer Implements ICrmDmsManager.CompanyNr
        Get
            Return DS.CompanyNr
        End Get
        Set(value As Integer)
            DS.CompanyNr = value
        End Set
    End Property

    Public Property FinYearNr As Integer Implements ICrmDmsManager.FinYearNr
        Get
            Return DS.FinYearNr
        End Get
        Set(value As Integer)
            DS.FinYearNr = value
        End Set
    End Property

    Public ReadOnly Property NotePrios As NotePrios
        Get
            ' The collection is created and cached on first access. Later accesses return the same
            ' instance and do not reload it.
            If GetCollection("NotePrios") Is Nothing Then SetCollection("NotePrios", New NotePrios(Me))
            Return GetCollection("NotePrios")
        End Get
    End Property
    Public ReadOnly Property NotePriosNld(ByVal noLoadData As Boolean) As NotePrios
        Get
            ' This uses its own cache key, separate from NotePrios, and noLoadData only counts on
            ' the first call. After NotePriosNld(True), a later NotePriosNld(False) still returns
            ' the collection that was built with True.
            If GetCollection("NotePriosNld") Is Nothing Then SetCollection("NotePriosNld", New NotePrios(Me, noLoadData))
            Return GetCollection("NotePriosNld")
        End Get
    End Property

    Public ReadOnly Property NoteTypes As NoteTypes
        Get
            If GetCollection("NoteTypes") Is Nothing Then SetCollection("NoteTypes", New NoteTypes(Me))
            Return GetCollection("NoteTypes")
        End Get
    End Property

    Public ReadOnly Property NoteActions As NoteActions
        Get
            If GetCollection("NoteActions") Is Nothing Then SetCollection("NoteActions", New NoteActions(Me))
            Return GetCollection("NoteActions")
        End Get
    End Property

    Public ReadOnly Property CustomerNotes As CustomerNotes
        Get
            ' The notes collection follows the same create-once pattern under the key
            ' "CustomerNotes".
            If GetCollection("CustomerNotes") Is Nothing Then SetCollection("CustomerNotes", New CustomerNotes(Me))
            Return GetCollection("CustomerNotes")
        End Get
    End Property

    Private ReadOnly Property ICrmDmsManager_NotePrios As IDataTableObject Implements ICrmDmsManager.NotePrios
        Get
            ' The interface members return the same cached instances typed as IDataTableObject, so
            ' callers through ICrmDmsManager and direct callers share one collection.
            Return Me.NotePrios
        End Get
    End Property
    Private ReadOnly Property ICrmDmsManager_NotePriosNld(ByVal noLoadData As Boolean) As IDataTableObject Implements ICrmDmsManager.NotePriosNld
        Get
            Return Me.NotePriosNld(noLoadData)
        End Get
    End Property

End Class
