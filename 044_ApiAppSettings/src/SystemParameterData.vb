' Wraps one row of tblSystemParameterData, which holds the value of a system parameter for a
' global, per-company or per-business-year scope. Every column property reads and writes through
' the base class's GetRowValue and SetRowValue by column name, and the attributes describe each
' column to the data layer and to generated screens. Param resolves the parameter definition
' lazily through the owning manager and caches it as a related object, so a row without a manager
' yields no Param. Missing column values fall back to defaults: 0 for the scope numbers, 1 January
' 1900 for DateEdited and "sys" for UserEdited.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api

''' <summary>
''' Tabel keeping the values of the tblSystemParameters either globally, by company and/or businessyear
''' </summary>
<DisplayName("Geänderte Parameterwerte"), Description("Tabelle: tblSystemParameterData. Tabel keeping the values of the tblSystemParameters either globally, by company and/or businessyear")>   _
<GridEditable(True), EntityClassMetadata(TableName:="tblSystemParameterData", DataTableName:="SystemParameterData", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>   _
Public Class SystemParameterData
    Inherits DataRowObject(Of AppSettingsManager)

#Region "Constructor and other custom code"

    Public Overrides Function ToString() As String
        ' Anything that formats the row as text shows the stored parameter value rather than the
        ' key.
        Return Me.Value
    End Function

    Protected Overrides Function Validating() As Boolean


        ' No validation rules are applied, so every row passes.
        Return True

    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' Nothing related is deleted together with this row.
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        ' Nothing beyond the row itself is saved.
        Return True
    End Function

#End Region


    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, nosearch:=True, nofilter:=True, IsPrimaryKey:=True), Editable(True), Browsable(False), Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    Public ReadOnly Property Key() As System.Guid
        Get
            ' There is no setter, so the primary key is only read through this class.
            Return MyBase.GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

    <DisplayName("Key to SystemParameters"), Description("Feld: ParamKey. <caption=Key to SystemParameters> <fielduse=hidden> <prompt=Systemparameterskey> <sort=2>"), EntityMemberMetadata(FieldName:="ParamKey", Usage:=Usage.Hidden, nosearch:=True, nofilter:=True, IsForeignKey:=True, PkTableName:="tblSystemParameters", PkFieldName:="Key"), Editable(False), Browsable(False), Display(Name:="Key to SystemParameters", ShortName:="Key to SystemParameters", Prompt:="Systemparameterskey", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    Public Property ParamKey As System.Guid
        Get
            Return MyBase.GetRowValue(Of System.Guid)("ParamKey")
        End Get
        Set(ByVal value As System.Guid)
            ' The third argument names the "Param" relation that the Param getter caches under,
            ' tying this key column to that cached object.
            MyBase.SetRowValue(Of System.Guid)("ParamKey", value, "Param")
        End Set
    End Property

    <DisplayName("Key to SystemParameters"), Description("Feld: ParamKey. <caption=Key to SystemParameters> <fielduse=hidden> <prompt=Systemparameterskey> <sort=2>"), EntityMemberMetadata(FieldName:="ParamKey", Usage:=Usage.Hidden, nosearch:=True, nofilter:=True, IsForeignKey:=True, PkTableName:="tblSystemParameters", PkFieldName:="Key"), Editable(True), Browsable(True), Display(Name:="Key to SystemParameters", ShortName:="Key to SystemParameters", Prompt:="Systemparameterskey", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    Public ReadOnly Property Param As SystemParameter
        Get
            ' The lookup runs only while no related object is cached. With no Manager it returns
            ' Nothing without caching, so a later call retries once a manager is attached. When
            ' FindItem finds no definition for ParamKey, Nothing is stored and the lookup repeats
            ' on the next access.
            If MyBase.GetRelObject(Of SystemParameter)("Param") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                MyBase.SetRelObject("Param", Manager.SystemParameters.FindItem("Key", Me.ParamKey))
            End If
            Return MyBase.GetRelObject(Of SystemParameter)("Param")
        End Get
    End Property


    <DisplayName("Mandantennummer"), Description("Feld: CompNbr. Wenn 0 gilt die Einstellung überall, sonst nur für den Mandanten <caption=Mandantennummer> <fielduse=hidden> <prompt=Mandantennummer> <sort=3>"), EntityMemberMetadata(FieldName:="CompNbr", Usage:=Usage.Hidden, nosearch:=True, nofilter:=True), Editable(True), Browsable(True), Display(Name:="Mandantennummer", Description:="Wenn 0 gilt die Einstellung überall, sonst nur für den Mandanten", ShortName:="Mandantennummer", Prompt:="Mandantennummer", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    Public Property CompNbr() As Integer
        Get
            ' Passing Nothing as the default yields 0 for an Integer, so a missing CompNbr reads
            ' as 0. Example: CompNbr 0 with BusinessYearNbr 0 is a global value, and CompNbr 5
            ' with BusinessYearNbr 0 applies to company 5 in every year.
            Return Me.GetRowValue(Of Integer)("CompNbr", Nothing)
        End Get
        Set(ByVal value As Integer)
            MyBase.SetRowValue(Of Integer)("CompNbr", value)
        End Set
    End Property

    <DisplayName("Geschäftsjahr-Nr."), Description("Feld: BusinessYearNbr. Wenn 0 gilt die Einstellung pro Mandant, sonst für das Geschäftsjahr <caption=Geschäftsjahr-Nr.> <fielduse=hidden> <prompt=Geschäftsjahr-Nr.> <sort=4>"), EntityMemberMetadata(FieldName:="BusinessYearNbr", Usage:=Usage.Hidden, nosearch:=True, nofilter:=True), Editable(True), Browsable(True), Display(Name:="Geschäftsjahr-Nr.", Description:="Wenn 0 gilt die Einstellung pro Mandant, sonst für das Geschäftsjahr", ShortName:="Geschäftsjahr-Nr.", Prompt:="Geschäftsjahr-Nr.", Order:=4, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    Public Property BusinessYearNbr() As Integer
        Get
            ' The same 0 fallback applies here. CompNbr 5 with BusinessYearNbr 3 narrows the value
            ' to business year 3 of company 5.
            Return Me.GetRowValue(Of Integer)("BusinessYearNbr", Nothing)
        End Get
        Set(ByVal value As Integer)
            MyBase.SetRowValue(Of Integer)("BusinessYearNbr", value)
        End Set
    End Property

    <DisplayName("Parameterwert"), Description("Feld: Value. <caption=Parameterwert> <fielduse=edit> <prompt=Aktueller Wert des Parameters> <sort=5>"), EntityMemberMetadata(FieldName:="Value", Usage:=Usage.Edit, MaxLength:=-1), Editable(True), Browsable(True), Display(Name:="Parameterwert", ShortName:="Parameterwert", Prompt:="Aktueller Wert des Parameters", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    Public Property Value() As String
        Get
            ' The value comes back as the stored string, with no conversion to the parameter's
            ' type, so callers parse it themselves.
            Return MyBase.GetRowValue(Of String)("Value")
        End Get
        Set(ByVal value As String)
            MyBase.SetRowValue(Of String)("Value", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>"), EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View), Editable(False), Browsable(True), Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    Public ReadOnly Property DateEdited As Date
        Get
            ' With no stored date this returns 1 January 1900 rather than Date.MinValue, which
            ' callers can compare against to spot an unset edit date.
            Return MyBase.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>"), EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25), Editable(False), Browsable(True), Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    Public ReadOnly Property UserEdited As String
        Get
            ' A row without a recorded editor reports "sys". There is no setter, so this class
            ' never writes the column.
            Return MyBase.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property " & Chr(34) & "Manager" & Chr(34) & "!" & vbCrLf & "Please use the " & Chr(34) & "Manager" & Chr(34) & " property from now on!", False)>
    <Browsable(False), [ReadOnly](True)> 
    Public ReadOnly Property AppSettingsManager As AppSettingsManager
        Get
            ' Returns the same object as Manager, and the attribute flags this alias as obsolete
            ' with a warning only.
            Return MyBase.Manager
        End Get
    End Property

    <Browsable(True), [ReadOnly](True)> 
    Public ReadOnly Property Myself As SystemParameterData
        Get
            ' Returns this same instance, letting code that works through properties or
            ' descriptors reach the whole row object.
            Return Me
        End Get
    End Property

End Class
