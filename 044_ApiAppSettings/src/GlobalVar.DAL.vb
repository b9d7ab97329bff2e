Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

''' <summary>
''' Table keeping the names of all systemwide variables which are used
'''   on several places by code as well as the Auswertungsserver-Reportdefinition 
'''  
'''   Possible varnames for master vars are:
'''   Varname	Desc
'''   @man	actual number of the company
'''   @spr	actual language
'''   @ges	actual business year
'''   @gbd	Date beginn of actual business year
'''   @gde	Date end of actual business year
'''   @mbd	Date beginn of actual company first year
'''   @med	Date End of actual company last year
'''   @actObject	actual or object in use
'''   @actParts	actual partnumber in use
'''   @actAdress	actual adress numer in use
'''   @actContact	actual contact number in use
'''   @actInvoice	actual invoice in use
'''   @actDispoOrder	actual Dispo Order in use
'''   @actProposal	actual proposal in use
'''   @actTour	actual tour in use
'''   @actDriver	actual driver in use
'''   @actCar	actual vehicle in use
'''   etc. etc. 
'''   not mastervars are always @mastervarname/fieldname (to load into var)
'''     as example   @actAdress/Name1 or @actAdress/ZIP Code
''' </summary>
<DisplayName("Globale Variabeln")>
<Description("Tabelle: tblGlobalVars. Table keeping the names of all systemwide variables which are used on several places by code as well as the Auswertungsserver-Reportdefinition    Possible varnames for master vars are: Varname	Desc @man	actual number of the company @spr	actual language @ges	actual business year @gbd	Date beginn of actual business year @gde	Date end of actual business year @mbd	Date beginn of actual company first year @med	Date End of actual company last year @actObject	actual or object in use @actParts	actual partnumber in use @actAdress	actual adress numer in use @actContact	actual contact number in use @actInvoice	actual invoice in use @actDispoOrder	actual Dispo Order in use @actProposal	actual proposal in use @actTour	actual tour in use @actDriver	actual driver in use @actCar	actual vehicle in use etc. etc.  not mastervars are always @mastervarname/fieldname (to load into var) as example @actAdress/Name1 or @actAdress/ZIP Code")>
<GridEditable(True)>
<EntityClassMetadata(ConflictOption:=System.Data.ConflictOption.OverwriteChanges, DataTableName:="GlobalVars", FilteringOnServer:=True, TableName:="tblGlobalVars")>
Public Class GlobalVar
    Inherits DataRowObject(Of AppSettingsManager)

#Region "Constructors"

#End Region 'Constructors

#Region "Public Overrides Functions"
    Public Overrides Function ToString() As String
        Return Varname
    End Function
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Every row passes validation; this class adds no checks on name form, length or MasterVar
    ''' consistency.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Deleting a variable removes no dependent data, so report definitions that still use the
    ''' name are left untouched.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Saving writes only this row; no related data is saved alongside it.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

#Region "Properties"

    ''' <summary>
    ''' Key
    ''' </summary>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <DisplayName("Key")>
    <Editable(True)>
    <Browsable(False)>
    <EntityMemberMetadata(FieldName:="Key", NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True, Usage:=Usage.Hidden)>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key; there is no setter here, so the key can only come from the row
            ' data.
            Return GetRowValue(Of Guid)(NameOf(Key))
        End Get
    End Property

    ''' <summary>
    ''' Variabelnname
    ''' </summary>
    <Display(Name:="Variabelnname", ShortName:="Variabelnname", Prompt:="Name der gloablen Variabel", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Description("Feld: Varname. <caption=Variabelnname> <fielduse=view> <prompt=Name der gloablen Variabel> <sort=2>")>
    <DisplayName("Variabelnname")>
    <Editable(False)>
    <Browsable(True)>
    <EntityMemberMetadata(FieldName:="Varname", Usage:=Usage.View, MaxLength:=25)>
    Public Property Varname As String
        Get
            ' Master variables have the form @varname; all others have the form
            ' @mastervarname/fieldname. For example, "@actAdress/Name1" is 16 characters and
            ' "@actAdress/ZIP Code" is 19. Both fit the declared MaxLength of 25, but that
            ' limit leaves room for only about 14 field-name characters after "@actAdress/".
            Return GetRowValue(Of String)(NameOf(Varname), "")
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(Varname), value)
        End Set
    End Property

    ''' <summary>
    ''' Beschreibung
    ''' </summary>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Erläuterungen", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Description("Feld: Desc. <caption=Beschreibung> <fielduse=view> <prompt=Erläuterungen> <sort=3>")>
    <DisplayName("Beschreibung")>
    <Editable(False)>
    <Browsable(True)>
    <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.View, MaxLength:=400)>
    Public Property Desc As String
        Get
            ' Unlike Varname, no fallback argument is passed, so a missing description is not
            ' turned into an empty string here.
            Return GetRowValue(Of String)(NameOf(Desc))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(Desc), value)
        End Set
    End Property

    ''' <summary>
    ''' Ja wenn Mastervariable
    ''' </summary>
    <Display(Name:="Ja wenn Mastervariable", Description:="If Mastervar then @varname else @varname/fieldname", ShortName:="Ja wenn Mastervariable", Prompt:="Mastervariable", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Description("Feld: MasterVar. If Mastervar then @varname else @varname/fieldname <caption=Ja wenn Mastervariable> <fielduse=view> <prompt=Mastervariable> <sort=4>")>
    <DisplayName("Ja wenn Mastervariable")>
    <Editable(False)>
    <Browsable(True)>
    <EntityMemberMetadata(FieldName:="MasterVar", Usage:=Usage.View)>
    Public Property MasterVar As Boolean
        Get
            ' True means the name has the @varname form, False means @varname/fieldname. So a
            ' True row should contain no "/" in Varname. Nothing in this class checks that.
            Return GetRowValue(Of Boolean)(NameOf(MasterVar), False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)(NameOf(MasterVar), value)
        End Set
    End Property

    ''' <summary>
    ''' Aenderungsdatum
    ''' </summary>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <DisplayName("Aenderungsdatum")>
    <Editable(False)>
    <Browsable(True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' The fallback passed here is 1 January 1900, not Date.MinValue. Code that tests
            ' for a missing edit date must compare against that value.
            Return GetRowValue(Of Date)(NameOf(DateEdited), New Date(1900, 1, 1))
        End Get
    End Property

    ''' <summary>
    ''' Erfasser
    ''' </summary>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <DisplayName("Erfasser")>
    <Editable(False)>
    <Browsable(True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    Public ReadOnly Property UserEdited As String
        Get
            ' The fallback passed here is "sys", so a row without a stored editor reads as
            ' edited by "sys" and not as empty.
            Return GetRowValue(Of String)(NameOf(UserEdited), "sys")
        End Get
    End Property

    ''' <summary>
    ''' This only forwards to Manager. The Obsolete attribute makes every caller of this name
    ''' get a compiler warning.
    ''' </summary>
    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property AppSettingsManager() As AppSettingsManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns this same instance. It is marked Browsable, unlike Key and AppSettingsManager.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself() As GlobalVar
        Get
            Return Me
        End Get
    End Property

#End Region 'Properties
End Class

''' <summary>
''' Table keeping the names of all systemwide variables which are used
'''   on several places by code as well as the Auswertungsserver-Reportdefinition 
'''  
'''   Possible varnames for master vars are:
'''   Varname	Desc
'''   @man	actual number of the company
'''   @spr	actual language
'''   @ges	actual business year
'''   @gbd	Date beginn of actual business year
'''   @gde	Date end of actual business year
'''   @mbd	Date beginn of actual company first year
'''   @med	Date End of actual company last year
'''   @actObject	actual or object in use
'''   @actParts	actual partnumber in use
'''   @actAdress	actual adress numer in use
'''   @actContact	actual contact number in use
'''   @actInvoice	actual invoice in use
'''   @actDispoOrder	actual Dispo Order in use
'''   @actProposal	actual proposal in use
'''   @actTour	actual tour in use
'''   @actDriver	actual driver in use
'''   @actCar	actual vehicle in use
'''   etc. etc. 
'''   not mastervars are always @mastervarname/fieldname (to load into var)
'''     as example   @actAdress/Name1 or @actAdress/ZIP Code
''' </summary>
<DisplayName("Globale Variabeln")>
<Description("Tabelle: tblGlobalVars. Table keeping the names of all systemwide variables which are used on several places by code as well as the Auswertungsserver-Reportdefinition    Possible varnames for master vars are: Varname	Desc @man	actual number of the company @spr	actual language @ges	actual business year @gbd	Date beginn of actual business year @gde	Date end of actual business year @mbd	Date beginn of actual company first year @med	Date End of actual company last year @actObject	actual or object in use @actParts	actual partnumber in use @actAdress	actual adress numer in use @actContact	actual contact number in use @actInvoice	actual invoice in use @actDispoOrder	actual Dispo Order in use @actProposal	actual proposal in use @actTour	actual tour in use @actDriver	actual driver in use @actCar	actual vehicle in use etc. etc.  not mastervars are always @mastervarname/fieldname (to load into var) as example @actAdress/Name1 or @actAdress/ZIP Code")>
<GridEditable(True)>
<EntityClassMetadata(ConflictOption:=System.Data.ConflictOption.OverwriteChanges, DataTableName:="GlobalVars", FilteringOnServer:=True, TableName:="tblGlobalVars")>
Public Class GlobalVars
    Inherits Gallanix.Dal.Table(Of GlobalVar, AppSettingsManager)

#Region "Constructors"
    Friend Sub New(ByVal manager As AppSettingsManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As AppSettingsManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Passing Nothing for the list source makes the base load rows using the filter and sort
    ''' given.
    ''' </summary>
    Friend Sub New(ByVal manager As AppSettingsManager, ByVal filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' An empty sort string is passed, so the order is left to the base class.
    ''' </summary>
    Friend Sub New(ByVal manager As AppSettingsManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Builds the table from a supplied list factory instead of a filter; sourceList is passed
    ''' through to the base.
    ''' </summary>
    Friend Sub New(ByVal manager As AppSettingsManager, ByVal getList As Func(Of IEnumerable(Of GlobalVar)), sort As String, sourceList As GlobalVars)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Same as above with an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As AppSettingsManager, ByVal getList As Func(Of IEnumerable(Of GlobalVar)), sourceList As GlobalVars)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

#End Region 'Constructors

#Region "Properties"
    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property AppSettingsManager() As AppSettingsManager
        Get
            Return Manager
        End Get
    End Property

#End Region 'Properties

#Region "Public Methods"
    ''' <summary>
    ''' An empty list returns Nothing before scanning. Otherwise this is a linear search, and it
    ''' also returns Nothing when no row has the key.
    ''' </summary>
    Public Function ItemByPk(ByVal key As Guid) As GlobalVar
        If Count <= 0 Then Return Nothing

        Return Where(Function(itm) itm.Key = key).FirstOrDefault
    End Function

#End Region 'Public Methods
End Class
