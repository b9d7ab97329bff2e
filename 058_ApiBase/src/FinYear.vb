' Fiscal years of a company are kept as FinYear rows in FinYears lists. A list can be loaded
' whole, by filter, from a supplied delegate, or as the child list of one Company, and several
' constructors default to the newest end date first. Before a year is accepted, Validating checks
' that its begin does not lie after its end. It also checks that the year's date range does not
' touch any other year of the same company, which it finds through the Company lookup and that
' company's FinYears. On insert, the list numbers each year one above the highest FinYearNr across
' all companies and, for a company's child list, stamps that company's number onto the item.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Ixtelix.UserManagement.Api

''' <summary>
''' Table
''' </summary>
<Global.System.ComponentModel.DisplayNameAttribute("Geschäftsjahre"),
Global.System.ComponentModel.DescriptionAttribute("Tabelle: tblFinYears. Data of fiscal years per mandant"),
Global.Ixtelix.Data.GridEditableAttribute(True),
Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblFinYears", DataTableName:="FinYears", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="DateEnd DESC")>
Public Class FinYear
Inherits Global.Ixtelix.Data.DataRowObject(Of BaseDataManager)

''' <summary>
''' Labels the year by the calendar year of its end date, so a fiscal year running across a calendar
''' boundary shows the later year.
''' </summary>
Public Overrides Function ToString() As String
    Return DateEnd.Year.ToString()
End Function

''' <summary>
''' Every check runs instead of stopping at the first failure, so one call can record several
''' errors, all attached to the DateBeg column; the result is False if any check failed.
''' </summary>
Protected Overrides Function Validating() As Boolean
  Dim isOk = True
  ' The first message comes from BaseStrings, while the other two are fixed English text.
  If DateBeg > DateEnd Then
    SetColumnError(BaseStrings.MsgTxtWrongStartDate, "DateBeg")
    isOk = False
  End If

  If DateDiff(DateInterval.Day, DateBeg, DateEnd) < 0 Then
    SetColumnError("The financial year interval is not correct.", "DateBeg")
    isOk = False
  End If

  ' Overlap with the company's other years is checked even when the date order above already
  ' failed.
  If HasOverlap() Then
    SetColumnError("The financial year dates overlap with an already existing financial year.", "DateBeg")
    isOk = False
  End If
  Return isOk
End Function

''' <summary>
''' Without a resolvable company there is nothing to compare against, so no overlap is reported.
''' </summary>
Private Function HasOverlap() As Boolean
  If Company Is Nothing Then Return False

  ' The year is compared with every other year in its company's list, skipping the entry with its
  ' own key so that a year already in the list does not clash with itself.
  For Each other In Company.FinYears.Where(Function(itm) itm.Key <> Key)
    ' Both ranges count as closed, so sharing a single day is an overlap: a year ending on the day
    ' the next one begins overlaps, while a year ending the day before does not.
    If DateBeg <= other.DateEnd AndAlso DateEnd >= other.DateBeg Then Return True
  Next

  Return False
End Function

Protected Overrides Function DeleteReferenceData() As Boolean
  Return True
End Function

Protected Overrides Function SaveReferenceData() As Boolean
  Return True
End Function

<Global.System.ComponentModel.DisplayNameAttribute("Key"),
Global.System.ComponentModel.DescriptionAttribute("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
Global.System.ComponentModel.DataAnnotations.EditableAttribute(True),
Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Key", ShortName:="Key", AutoGenerateFilter:=False, Order:=1, AutoGenerateField:=False),
Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Global.Ixtelix.Data.Usage.Hidden, IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True),
Global.System.ComponentModel.BrowsableAttribute(False)>
Public ReadOnly Property Key() As Global.System.Guid
    Get
        Return MyBase.GetRowValue(Of Global.System.Guid)("Key")
    End Get
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Gschäftsjahrnr"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: FinYearNr. Nbr of the financial year <caption=Gschäftsjahrnr> <fielduse=view> <prompt=Finanzjahrnummer> <sort=2>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(False),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Gschäftsjahrnr", Description:="Nbr of the financial year", ShortName:="Gschäftsjahrnr", Prompt:="Finanzjahrnummer", AutoGenerateFilter:=True, Order:=2, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="FinYearNr", IsUnique:=True, Usage:=Global.Ixtelix.Data.Usage.View),
 Global.System.ComponentModel.BrowsableAttribute(False)>
Public Property FinYearNr() As Global.System.Int32
  Get
    ' An unset number reads as 0; FinYears.InsertItem overwrites it on every insert.
    Return MyBase.GetRowValue(Of Global.System.Int32)("FinYearNr", 0)
  End Get
  Set(ByVal value As Global.System.Int32)
    MyBase.SetRowValue(Of Global.System.Int32)("FinYearNr", value)
  End Set
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Mandant"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: CompanyNr. <caption=Mandant> <fielduse=edit> <prompt=Mandant> <sort=3>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(False),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Mandant", ShortName:="Mandant", Prompt:="Mandant", AutoGenerateFilter:=False, AutoGenerateField:=False),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="CompanyNr", Usage:=Global.Ixtelix.Data.Usage.Edit, IsForeignKey:=True, PkTableName:="tblCompanies", PkFieldName:="CompanyNr", NoSearch:=True, NoFilter:=True, IsUnique:=True),
 Global.System.ComponentModel.BrowsableAttribute(False)>
Public Property CompanyNr() As Global.System.Int32
  Get
    Return MyBase.GetRowValue(Of Global.System.Int32)("CompanyNr", 0)
  End Get
  Set(ByVal value As Global.System.Int32)
    ' Passes the name Company along with the value; this is the same name under which the Company
    ' property caches its looked-up object.
    MyBase.SetRowValue(Of Global.System.Int32)("CompanyNr", value, "Company")
  End Set
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Mandant"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: CompanyNr. <caption=Mandant> <fielduse=edit> <prompt=Mandant> <sort=3>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(True),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Mandant", ShortName:="Mandant", Prompt:="Mandant", AutoGenerateFilter:=True, Order:=3, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="CompanyNr", Usage:=Global.Ixtelix.Data.Usage.Edit, IsForeignKey:=True, PkTableName:="tblCompanies", PkFieldName:="CompanyNr", NoSearch:=True, IsUnique:=True),
 Global.System.ComponentModel.BrowsableAttribute(False)>
Public ReadOnly Property Company As Company
  Get
    ' Looks the company up by CompanyNr on first access and caches the result. With no manager,
    ' Nothing is returned and nothing is cached. A lookup that finds nothing leaves the cache
    ' empty, so the search runs again on the next read.
    If MyBase.GetRelObject(Of Company)("Company") Is Nothing Then
      If MyBase.Manager Is Nothing Then Return Nothing
      MyBase.SetRelObject("Company", MyBase.Manager.Companies.FindItem("CompanyNr", CompanyNr))
    End If
    Return MyBase.GetRelObject(Of Company)("Company")
  End Get
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Geschäftsjahr von"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: DateBeg. <caption=Geschäftsjahr von> <fielduse=mand> <prompt=Beginn des Geschäftsjahres> <sort=4>"),
 Global.System.ComponentModel.DataAnnotations.RequiredAttribute(),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(True),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Geschäftsjahr von", ShortName:="Geschäftsjahr von", Prompt:="Beginn des Geschäftsjahres", AutoGenerateFilter:=True, Order:=4, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DateBeg", Usage:=Global.Ixtelix.Data.Usage.Mandatory),
 Global.System.ComponentModel.BrowsableAttribute(True)>
Public Property DateBeg() As Global.System.DateTime
  Get
    ' An unset begin reads as the same fixed fallback as an unset end, so on a fresh row the two
    ' are equal and both order checks in Validating pass.
    Return MyBase.GetRowValue(Of Global.System.DateTime)("DateBeg", New Global.System.DateTime(1900, 1, 1, 0, 0, 0, 0))
  End Get
  Set(ByVal value As Global.System.DateTime)
    MyBase.SetRowValue(Of Global.System.DateTime)("DateBeg", value)
  End Set
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Geschäftsjahr bis"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: DateEnd. <caption=Geschäftsjahr bis> <fielduse=mand> <prompt=Endedes Geschäftsjahres> <sort=5>"),
 Global.System.ComponentModel.DataAnnotations.RequiredAttribute(),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(True),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Geschäftsjahr bis", ShortName:="Geschäftsjahr bis", Prompt:="Endedes Geschäftsjahres", AutoGenerateFilter:=True, Order:=5, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DateEnd", Usage:=Global.Ixtelix.Data.Usage.Mandatory),
 Global.System.ComponentModel.BrowsableAttribute(True)>
Public Property DateEnd() As Global.System.DateTime
  Get
    Return MyBase.GetRowValue(Of Global.System.DateTime)("DateEnd", New Global.System.DateTime(1900, 1, 1, 0, 0, 0, 0))
  End Get
  Set(ByVal value As Global.System.DateTime)
    MyBase.SetRowValue(Of Global.System.DateTime)("DateEnd", value)
  End Set
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Geschäftsjahr aktiv"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: Open. 1=gesperrt ; 0=bearbeitbar <caption=Geschäftsjahr aktiv> <fielduse=mand> <prompt=Geschäftsjahr gesperrt> <sort=6>"),
 Global.System.ComponentModel.DataAnnotations.RequiredAttribute(),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(True),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Geschäftsjahr aktiv", Description:="1=gesperrt ; 0=bearbeitbar", ShortName:="Geschäftsjahr aktiv", Prompt:="Geschäftsjahr gesperrt", AutoGenerateFilter:=True, Order:=6, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="Open", Usage:=Global.Ixtelix.Data.Usage.Mandatory),
 Global.System.ComponentModel.BrowsableAttribute(True)>
Public Property Open() As Global.System.Boolean
  Get
    ' An unset flag reads as False.
    Return MyBase.GetRowValue(Of Global.System.Boolean)("Open", False)
  End Get
  Set(ByVal value As Global.System.Boolean)
    MyBase.SetRowValue(Of Global.System.Boolean)("Open", value)
  End Set
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Aenderungsdatum"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(False),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateFilter:=True, Order:=7, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Global.Ixtelix.Data.Usage.View),
 Global.System.ComponentModel.BrowsableAttribute(True)>
Public Property DateEdited() As Global.System.DateTime
  Get
    ' Unlike on EmpType, the edit date and the editor have setters here.
    Return MyBase.GetRowValue(Of Global.System.DateTime)("DateEdited", New Global.System.DateTime(1900, 1, 1, 0, 0, 0, 0))
  End Get
  Set(ByVal value As Global.System.DateTime)
    MyBase.SetRowValue(Of Global.System.DateTime)("DateEdited", value)
  End Set
End Property

<Global.System.ComponentModel.DisplayNameAttribute("Erfasser"),
 Global.System.ComponentModel.DescriptionAttribute("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>"),
 Global.System.ComponentModel.DataAnnotations.EditableAttribute(False),
 Global.System.ComponentModel.DataAnnotations.DisplayAttribute(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", AutoGenerateFilter:=True, Order:=8, AutoGenerateField:=True),
 Global.Ixtelix.Data.EntityMemberMetadataAttribute(FieldName:="UserEdited", MaxLength:=25, Usage:=Global.Ixtelix.Data.Usage.View),
 Global.System.ComponentModel.BrowsableAttribute(True)>
Public Property UserEdited() As Global.System.String
  Get
    ' An unset editor reads as an empty string.
    Return MyBase.GetRowValue(Of Global.System.String)("UserEdited", "")
  End Get
  Set(ByVal value As Global.System.String)
    MyBase.SetRowValue(Of Global.System.String)("UserEdited", value)
  End Set
End Property

''' <summary>
''' Alias of Manager, marked obsolete and hidden from property grids.
''' </summary>
<Global.System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False),
Global.System.ComponentModel.Browsable(False),
Global.System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property BaseDataManager As BaseDataManager
  Get
    Return MyBase.Manager
  End Get
End Property


''' <summary>
''' Exposes the instance itself as a read-only, browsable property.
''' </summary>
<Global.System.ComponentModel.Browsable(True),
Global.System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property Myself As FinYear
    Get
        Return Me
    End Get
End Property

End Class


''' <summary>
''' Table
''' </summary>
<Global.System.ComponentModel.DisplayNameAttribute("Geschäftsjahre"),
Global.System.ComponentModel.DescriptionAttribute("Tabelle: tblFinYears. Data of fiscal years per mandant"),
Global.Ixtelix.Data.GridEditableAttribute(True),
Global.Ixtelix.Data.EntityClassMetadataAttribute(TableName:="tblFinYears", DataTableName:="FinYears", ConflictOption:=Global.System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="DateEnd DESC")>
Public Class FinYears
Inherits Gallanix.Dal.Table(Of FinYear, BaseDataManager)

''' <summary>
''' Every inserted year gets a fresh number before the base insert, replacing any number the caller
''' set; the item must not be Nothing, because its property is written first.
''' </summary>
Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As FinYear)
  item.FinYearNr = GetNextFinYearNr()

  MyBase.InsertItem(index, item)
End Sub

''' <summary>
''' Returns one more than the highest FinYearNr found in the FinYears of every company the manager
''' holds, so numbers grow across companies rather than per company. Example: if one company holds
''' years numbered 3 and 5 and another holds 4, the next number is 6; with no years anywhere, it is
''' 1.
''' </summary>
Private Function GetNextFinYearNr() As Integer
  Dim maxFinYearNr As Integer = 0
  Dim listStr As String = ""
  ' When this list's underlying rows are empty and there is no manager, the result is 1, without
  ' looking at other companies' years.
  If MyBase.OriginalList.Count = 0 AndAlso Manager Is Nothing Then Return 1
  ' Walks all companies, not only this list's parent, so a company's child list and any other
  ' FinYears list draw from one shared sequence.
  For Each comp As Company In Manager.Companies
    For Each itm As FinYear In comp.FinYears
      If itm.FinYearNr > maxFinYearNr Then maxFinYearNr = itm.FinYearNr
      listStr &= itm.FinYearNr & " _ "
    Next
  Next
  maxFinYearNr += 1
  Return maxFinYearNr
End Function

''' <summary>
''' Each constructor only forwards to the base table, some with a fixed newest-end-first sort.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager)
  MyBase.New(manager)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal noLoadData As Boolean)
  MyBase.New(manager, noLoadData)
End Sub

''' <summary>
''' Uses the caller's sort exactly as given, even when it is empty; the overload without a sort
''' falls back to the newest end date first.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String, ByVal sort As String)
  MyBase.New(manager, Nothing, filterExpression, sort)
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal filterExpression As String)
  MyBase.New(manager, Nothing, filterExpression, "DateEnd DESC")
End Sub

Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of FinYear)), ByVal sort As String, ByVal sourceList As FinYears)
  MyBase.New(manager, getList, sort, sourceList)
End Sub

''' <summary>
''' Delegate-based list sorted with the newest end date first.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager, ByVal getList As Func(Of IEnumerable(Of FinYear)), ByVal sourceList As FinYears)
  MyBase.New(manager, getList, "DateEnd DESC", sourceList)
End Sub


''' <summary>
''' Builds a company's child list: the filter matches CompanyNr as an unquoted number, the sort puts
''' the newest end date first, and the company is stored as parent for InsertItemCore. parentCompany
''' must not be Nothing, because its number is read while the filter is built.
''' </summary>
Friend Sub New(ByVal manager As BaseDataManager, ByVal parentCompany As Company)
    MyBase.New(manager, Nothing, "([CompanyNr] = " & parentCompany.CompanyNr & ")", "DateEnd DESC")
    SetParentObj("Company", parentCompany)
End Sub
''' <summary>
''' Parent stored by the company constructor; it is read on insert to stamp CompanyNr.
''' </summary>
Friend ReadOnly Property Company As Company
    Get
        Return GetParentObj(Of Company)("Company")
    End Get
End Property


<Global.System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False),
 Global.System.ComponentModel.Browsable(False),
 Global.System.ComponentModel.ReadOnly(True)>
Public ReadOnly Property BaseDataManager As BaseDataManager
  Get
    Return MyBase.Manager
  End Get
End Property


''' <summary>
''' Returns the first year whose Key matches, or Nothing for an empty list or when no key matches.
''' </summary>
Public Overloads Function ItemByPk(key As Guid) As FinYear
  If MyBase.Count <= 0 Then Return Nothing
  Return MyBase.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault()
End Function

''' <summary>
''' Matches on both numbers; VB's And evaluates both comparisons for each item, and the first year
''' matching both is returned.
''' </summary>
Public Overloads Function ItemByUk(finYearNr As Integer, companyNr As Integer) As FinYear
  If MyBase.Count <= 0 Then Return Nothing
  Return MyBase.Where(Function(itm) Equals(itm.FinYearNr, finYearNr) And Equals(itm.CompanyNr, companyNr)).FirstOrDefault()
End Function

''' <summary>
''' In a company's child list every inserted year takes that company's number, which is the value
''' the Company lookup used by the overlap check searches by; a Nothing item, or a list without a
''' parent, passes through unchanged.
''' </summary>
Protected Overrides Sub InsertItemCore(index As Integer, item As FinYear)
  If item IsNot Nothing AndAlso Company IsNot Nothing Then
    item.CompanyNr = Company.CompanyNr
  End If
  MyBase.InsertItemCore(index, item)
End Sub

End Class
