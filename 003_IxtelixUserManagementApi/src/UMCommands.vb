' Holds the UMCommand rows mapped to tblUMCommands as a typed collection tied to a
' UserMngmtManager. Every constructor is Friend and only forwards its arguments to the Table base,
' so only code in the same assembly can create instances. ItemByPk finds a row by its Guid key by
' scanning the loaded items.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

<DisplayName("Befehlsliste")>
<Description("Tabelle: tblUMCommands. Table that contain all the commands of the application")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblUMCommands",
                   DataTableName:="UMCommands",
                   ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
                   FilteringOnServer:=False)>
Public Class UMCommands
    Inherits Table(Of UMCommand, UserMngmtManager)

#Region "Constructors"

    Friend Sub New(manager As UserMngmtManager)

        MyBase.New(manager)

    End Sub

    Friend Sub New(manager As UserMngmtManager,
                   noLoadData As Boolean)

        MyBase.New(manager, noLoadData)

    End Sub

    Friend Sub New(manager As UserMngmtManager,
                   filterExpression As String,
                   sort As String)

        MyBase.New(manager, filterExpression:=filterExpression, sort:=sort)

    End Sub


    Friend Sub New(manager As UserMngmtManager,
                   filterExpression As String)

        MyBase.New(manager, filterExpression:=filterExpression)

    End Sub

    Friend Sub New(manager As UserMngmtManager,
                   getList As Func(Of IEnumerable(Of UMCommand)),
                   sort As String,
                   sourceList As UMCommands)

        MyBase.New(manager, getList, sort, sourceList)

    End Sub

    ''' <summary>
    ''' Behaves like the four-argument overload, with an empty sort string passed in place of sort.
    ''' </summary>
    Friend Sub New(manager As UserMngmtManager,
                   getList As Func(Of IEnumerable(Of UMCommand)),
                   sourceList As UMCommands)

        MyBase.New(manager, getList, "", sourceList)

    End Sub

#End Region

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <ComponentModel.Browsable(False)>
    <ComponentModel.ReadOnly(True)>
    Public ReadOnly Property UserMngmtManager As UserMngmtManager
        Get
            ' Returns the same object as Manager, so older callers and newer ones share one
            ' manager instance.
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the first item whose Key equals key, or Nothing when the collection is empty or no
    ''' item matches. With duplicate keys, the one earliest in enumeration order wins, and the
    ''' search is a linear scan over the loaded items.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As UMCommand

        If Me.Count <= 0 Then Return Nothing

        Return Me.Where(Function(itm As UMCommand) Object.Equals(itm.Key, key)).FirstOrDefault

    End Function

End Class
