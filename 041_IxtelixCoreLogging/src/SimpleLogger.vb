' Provides a file logger that is built either per call with a path, file name and level, or as one
' lazily created shared instance; DestroyInstance disposes that instance so the next Log access
' creates a new one.
Imports Ixtelix.Core.Configuration
Imports System.IO

Public NotInheritable Class SimpleLogger
    Inherits SimpleLoggerBase

#Region "Members"

    Private Shared instance As SimpleLogger
    Private Shared ReadOnly instanceSyncObject As New Object

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(path As String, fileName As String, Optional writeLogLevel As LogLevel = LogLevel.SUMMARY)
        Me.New()
        Me.Path = path
        Me.FileName = fileName
        Me.WriteLogLevel = writeLogLevel
        ' Called last so that Path and FileName are already assigned when DeleteLog runs.
        DeleteLog()
    End Sub

    Public Shared Function Create(path As String, fileName As String, Optional writeLogLevel As LogLevel = LogLevel.SUMMARY) As SimpleLogger
        Return New SimpleLogger(path, fileName, writeLogLevel)
    End Function

#End Region

#Region "Functions"

    Public Shared ReadOnly Property Log As SimpleLogger
        Get
            ' The lock stops two threads from each creating an instance on first access.
            SyncLock instanceSyncObject
                If (instance Is Nothing) Then
                    ' Uses the parameterless constructor, so no path is set and DeleteLog is not
                    ' called.
                    instance = New SimpleLogger()
                End If
            End SyncLock
            Return instance
        End Get
    End Property

    Public Shared Sub DestroyInstance()
        If Not instance Is Nothing Then
            instance.Dispose()
            instance = Nothing
        End If
    End Sub

#End Region

End Class
