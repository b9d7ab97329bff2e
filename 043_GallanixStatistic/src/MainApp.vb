' Holds one shared application object that carries the database connection and the migration
' settings. Instance builds the MainApp under a lock on first access and sets the company number
' to 1 through Application, which creates the underlying application object on first use and
' stamps it with the Windows user name. Provider and ConnectionString read straight from that
' object, and SetConnection hands both values to it together with the cached migration options.
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports A = Api
Imports AStatic = Api.Statistic
Imports Gallanix.Dal

Public Class MainApp
	Private Shared _instance As MainApp    
    Private Shared ReadOnly _lock As New Object
	Private Sub New() ' Make sure no other object can create an instance of the MainApp class
	End Sub 

	Public Shared ReadOnly Property Instance As MainApp
		Get
			SyncLock _lock
				If _instance Is Nothing Then
                    _instance = New MainApp
                    _instance.Application.CompanyNr = 1
                End If
            End SyncLock
            Return _instance
		End Get
	End Property

    Private WithEvents _app As A.Application
    Public ReadOnly Property Application As A.Application
        Get
            If _app Is Nothing Then 
                _app = New A.Application
                _app.CurrentUser = Environment.UserName
            End If
            Return _app
        End Get
    End Property

    Private Shared _dbMigOptions As DBMigrationOptions
    ''' <summary>
    ''' The options are built only once, so the silent flag of the first call sticks, and later
    ''' calls, including the False passed by SetConnection, get that earlier value.
    ''' </summary>
    Public Shared Function GetDBMigOptions(Optional silent As Boolean = False) As DBMigrationOptions
        If _dbMigOptions Is Nothing Then
            _dbMigOptions = New DBMigrationOptions With { 
                .DBShemaFilePath = GetSchemaFilePath(), 
                .LogDirPath = LogDir, 
                .RelNoCheck = True,
                .NoRelations = False,
                .Silent = silent
            }
        End If
        Return _dbMigOptions
    End Function

	Public ReadOnly Property Provider As ProviderName 
	    Get
			Return Application.ProviderName
		End Get
    End Property

	Public ReadOnly Property ConnectionString As String
		Get
			Return Application.ConnectionString
		End Get
	End Property

	Public Function SetConnection(provider As ProviderName, connString As String) As Boolean
		Return Application.SetConnection(provider, connString, GetDBMigOptions(False))
	End Function
End Class
