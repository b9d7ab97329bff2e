' Provides DispoDocs, the list of rows from tblDispoDoc held by a DispositionManager. A list can
' be built for a single DispoOrderType; it then filters on that type's key and writes the key onto
' each inserted document. Other constructors pass an optional filter, sort or source list straight
' to the Table base class.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblDispoDoc. Table for Disporders
''' </summary>
<DisplayName(""), Description("Tabelle: tblDispoDoc. Table for Disporders"), GridEditableAttribute(False), EntityClassMetadataAttribute(TableName:="tblDispoDoc", DataTableName:="DispoDoc", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoDocs
    Inherits Table(Of DispoDoc, DispositionManager)

    ''' <summary>
    ''' The tmp argument is never read. Apart from being Public, this constructor behaves like the
    ''' Friend overload that takes a manager and noLoadData.
    ''' </summary>
    Public Sub New(parent As DispositionManager, noLoadData As Boolean, tmp As Object)
        MyBase.New(parent, noLoadData)
    End Sub

#Region "Database Fields"
#End Region 'Database Fields

#Region "Realtionships"

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property

    Friend ReadOnly Property DispoOrderType As DispoOrderType
        Get
            Return GetParentObj(Of DispoOrderType)(NameOf(DispoOrderType))
        End Get
    End Property

    Friend Sub New(dispoManager As DispositionManager, orderType As DispoOrderType)
        ' The filter compares DispoOrderTypeKey with the order type's Key as text; orderType must
        ' not be Nothing, because its Key is read in the base call.
        MyBase.New(dispoManager, Nothing, "([DispoOrderTypeKey] = '" & orderType.Key.ToString & "')", "")
        SetParentObj(Of DispoOrderType)(NameOf(DispoOrderType), orderType)
    End Sub

#End Region 'Realtionships

#Region "Create and Destroy"

    Friend Sub New(dispoManager As DispositionManager)
        MyBase.New(dispoManager)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, noLoadData As Boolean)
        MyBase.New(dispoManager, noLoadData)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, filterExpression As String, sort As String)
        MyBase.New(dispoManager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, filterExpression As String)
        MyBase.New(dispoManager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(dispoManager As DispositionManager, getList As Func(Of IEnumerable(Of DispoDoc)), sort As String, sourceList As DispoDocs)
        MyBase.New(dispoManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, getList As Func(Of IEnumerable(Of DispoDoc)), sourceList As DispoDocs)
        MyBase.New(dispoManager, getList, "", sourceList)
    End Sub

#End Region 'Create and Destroy

#Region "Methods and functions"

    ''' <summary>
    ''' Linear scan of the loaded documents; an empty list returns Nothing right away.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DispoDoc
        If Count <= 0 Then
            Return Nothing
        Else
            Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
        End If
    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, newItem As DispoDoc)
        ' Only in a list built for an order type is each new document assigned that type's key
        ' before insertion.
        If Not newItem Is Nothing AndAlso DispoOrderType IsNot Nothing Then newItem.DispoOrderTypeKey = DispoOrderType.Key
        MyBase.InsertItemCore(index, newItem)
    End Sub

#End Region 'Methods and functions

End Class
