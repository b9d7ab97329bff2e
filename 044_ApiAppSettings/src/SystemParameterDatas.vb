' A collection of SystemParameterData rows from tblSystemParameterData, which can be bound to one
' SystemParameter. The per-parameter constructor filters on that parameter's key and remembers the
' parameter. Inserts into such a collection then stamp the key onto new rows.
Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Unlike SystemModules, no DefaultSort is set, and the constructors without a sort argument pass
''' an empty sort.
''' </summary>
<DisplayName("Geänderte Parameterwerte"),
 Description("Tabelle: tblSystemParameterData. Tabel keeping the values of the tblSystemParameters either globally, by company and/or businessyear"),
 GridEditableAttribute(True),
 EntityClassMetadata(TableName:="tblSystemParameterData", DataTableName:="SystemParameterData",
     ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class SystemParameterDatas
    Inherits Gallanix.Dal.Table(Of SystemParameterData, AppSettingsManager)


#Region "---- Constructors ----"

    Friend Sub New(manager As AppSettingsManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As AppSettingsManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As AppSettingsManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As AppSettingsManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As AppSettingsManager, getList As Func(Of IEnumerable(Of SystemParameterData)), sort As String, sourceList As SystemParameterDatas)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As AppSettingsManager, getList As Func(Of IEnumerable(Of SystemParameterData)), sourceList As SystemParameterDatas)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' The filter quotes the key's text form, giving ([ParamKey] = '&lt;guid&gt;'). The parameter
    ''' is stored under the name Param for Param and InsertItemCore to read. systemParameter must
    ''' not be Nothing.
    ''' </summary>
    Friend Sub New(manager As AppSettingsManager, systemParameter As SystemParameter)
        MyBase.New(manager, Nothing, $"([ParamKey] = '{systemParameter.Key.ToString}')", "")
        Me.SetParentObj(Of SystemParameter)("Param", systemParameter)
    End Sub
#End Region

#Region "---- public Properties ----"
    ''' <summary>
    ''' Returns Nothing unless the collection was built by the per-parameter constructor.
    ''' </summary>
    Friend ReadOnly Property Param() As SystemParameter
        Get
            Return Me.GetParentObj(Of SystemParameter)("Param")
        End Get
    End Property

<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
    "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property AppSettingsManager() As AppSettingsManager
        Get
            Return Me.Manager
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Liefert ein gewünschtes Item gezielt über den Primary Key zurück.
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ItemByPk(key As Guid) As SystemParameterData
        ' Returns Nothing for an empty collection; otherwise it returns the first row whose Key
        ' equals the argument by value.
        If Me.Count > 0 Then
            Return Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Inside a per-parameter collection, each non-null inserted row gets the parameter's Key as
    ''' its ParamKey, which keeps it within the filter. Without a parent, the row is left unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As SystemParameterData)
        If item IsNot Nothing Then
            If Me.Param IsNot Nothing Then
                item.ParamKey = Me.Param.Key
            End If
        End If
        MyBase.InsertItemCore(index, item)
    End Sub


End Class
