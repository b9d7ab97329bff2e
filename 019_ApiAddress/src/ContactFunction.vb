' Maps rows of tblContactFunctions to ContactFunction objects and collects them in the
' ContactFunctions table class, both bound to an AddressManager through their generic base types.
' Each property reads or writes its column through GetRowValue/SetRowValue, and the attributes on
' classes and members carry the table and column names, lengths, captions and usage used for
' display and storage. A ContactFunction lazily builds a Contacts list filtered on its own Key, so
' contacts inserted there receive this function's key.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports Gallanix.Dal

<DisplayName("Kontaktfunktion")>
<Description("Tabelle: tblContactFunctions. Table for categorizing Contacts in Groups like Geschäftsleite, Buchhalter, Verkauf, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblContactFunctions", DataTableName:="ContactFunctions", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class ContactFunction
    Inherits DataRowObject(Of AddressManager)

    ''' <summary>
    ''' The object prints as its function name, which is an empty string when the column is unset
    ''' because the getter passes "" as fallback.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Function
    End Function

    ''' <summary>
    ''' Validating, DeleteReferenceData and SaveReferenceData each return True unconditionally, so
    ''' this class adds no field checks or dependent-row handling of its own.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    Public Sub New()
    End Sub

    <DisplayName("Kontakte")>
    <Browsable(False)>
    Public ReadOnly Property Contacts() As Contacts
        Get
            ' The child list is created on first read and cached under "Contacts", so every later
            ' read returns the same instance and its pending changes stay with this row. The
            ' Contacts constructor used here filters on FunctionKey equal to this Key and
            ' registers this row as parent "Function"; that is how contacts inserted into the list
            ' get this function's key.
            If GetRelObject(Of Contacts)("Contacts") Is Nothing Then SetRelObject("Contacts", New Contacts(Manager, Me))
            Return GetRelObject(Of Contacts)("Contacts")
        End Get
    End Property

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key() As Guid
        Get
            ' Primary key with no setter, so its value is only ever assigned outside this class.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Funktion")>
    <Description("Feld: Function. <caption=Funktion> <fielduse=edit> <prompt=Funktion des Kontaktes> <sort=2>")>
    <Display(Name:="Funktion", ShortName:="Funktion", Prompt:="Funktion des Kontaktes", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Function", Usage:=Usage.Edit, MaxLength:=40)>
    <Editable(True)>
    <Browsable(True)>
    Public Property [Function]() As String
        Get
            ' Passes "" as the fallback value, so callers and ToString get an empty string for an
            ' unset column.
            Return GetRowValue(Of String)("Function", "")
        End Get
        Set
            SetRowValue(Of String)("Function", Value)
        End Set
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: DateEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=4>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As DateTime
        Get
            ' DateTime cannot hold Nothing, so a fixed midnight DateTime is passed as the fallback
            ' for an unset column.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("UserEdited")>
    <Description("Feld: UserEdited. <caption=> <fielduse=edit> <prompt=> <sort=5>")>
    <Display(Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Falls back to "sys"; there is no setter, so the editor name is written outside this
            ' class.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!")>
    Public Shadows ReadOnly Property AddressManager() As AddressManager
        Get
            ' Returns exactly the same object as Manager; the Obsolete attribute steers callers to
            ' Manager instead.
            Return Manager
        End Get
    End Property

    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself() As ContactFunction
        Get
            ' Returns the row itself; being browsable, it lets property-based binding expose the
            ' whole object as one column value.
            Return Me
        End Get
    End Property
End Class

''' <summary>
''' Holds the ContactFunction rows of one AddressManager; the Friend constructors only forward to
''' the base Table, choosing a full load, no load, a filter expression with optional sort, or a
''' getList delegate over a sourceList.
''' </summary>
<DisplayName("Kontaktfunktion")>
<Description("Tabelle: tblContactFunctions. Table for categorizing Contacts in Groups like Geschäftsleite, Buchhalter, Verkauf, etc.")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblContactFunctions", DataTableName:="ContactFunctions", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class ContactFunctions
    Inherits Table(Of ContactFunction, AddressManager)

    Friend Sub New(inManager As AddressManager)
        MyBase.New(inManager)
    End Sub

    Friend Sub New(inManager As AddressManager, noLoadData As Boolean)
        MyBase.New(inManager, noLoadData)
    End Sub

    ''' <summary>
    ''' Passes Nothing as getList so the base selects rows by filterExpression; the two-argument
    ''' overload below does the same with an empty sort.
    ''' </summary>
    Friend Sub New(inManager As AddressManager, filterExpression As String, sort As String)
        MyBase.New(inManager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(inManager As AddressManager, filterExpression As String)
        MyBase.New(inManager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(inManager As AddressManager, getList As Func(Of IEnumerable(Of ContactFunction)), sort As String, sourceList As ContactFunctions)
        MyBase.New(inManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(inManager As AddressManager, getList As Func(Of IEnumerable(Of ContactFunction)), sourceList As ContactFunctions)
        MyBase.New(inManager, getList, "", sourceList)
    End Sub

    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!")>
    Public Shadows ReadOnly Property AddressManager() As AddressManager
        Get
            Return Manager
        End Get
    End Property

    Public Function ItemByPk(key As Guid) As ContactFunction
        ' The Count check returns Nothing for an empty list before any search; otherwise
        ' Object.Equals compares the two Guids by value and the first match wins, or Nothing when
        ' none matches.
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
    End Function
End Class
