/*
 * Maps rows of the tblLicenseModuleAccess table to typed entity objects and provides a collection
 * type over them. Each property reads or writes a named column through the base class's row
 * accessors, and the attributes supply the display, editing, filter and key metadata for each
 * column. The Module property resolves the related system module lazily, from the ModuleNbr value,
 * through the manager's application and its settings manager, and keeps the result as a relation
 * object. The collection class forwards its constructors to the base table for a full load, a
 * no-load variant, filter and sort expressions or a delegate-backed list, and adds a lookup by the
 * Guid primary key.
 */
using System;
using System.Linq;
using System.ComponentModel; 
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.IO;

using Ixtelix.Data;
using Gallanix.Dal;

namespace Api.Licensing
{	
	/// <summary>
	/// Table: tblLicenseModuleAccess, This table defines the screens, menuepoints which have to be endbled/disabled or hidden
	/// </summary>	
	[DisplayName("Modulzugriffsdefinition")]
	[Description("Tabelle: tblLicenseModuleAccess. This table defines the screens, menuepoints which have to be endbled/disabled or hidden")]
	[GridEditable(false)]
	[EntityClassMetadata(TableName = @"tblLicenseModuleAccess", DataTableName = @"LicenseModuleAccess"
		, ConflictOption = ConflictOption.OverwriteChanges, FilteringOnServer=true)]
	public class LicenseModuleAccess : DataRowObject<LicensingManager>
	{
		/// <summary>
		/// Parameterless constructor; the row values are supplied through the base class accessors
		/// rather than set here.
		/// </summary>
		public LicenseModuleAccess() { }
		
		[DisplayName("Key")]
		[Description("Feld: Key. <caption=> <fielduse=hidden> <prompt=> <sort=1>")]
		[System.ComponentModel.DataAnnotations.Display(Order = 1, AutoGenerateField = false, AutoGenerateFilter = false)]
		[EntityMemberMetadata(FieldName = "Key", Usage = Usage.Hidden, NoSearch = true, NoFilter = true, IsPrimaryKey = true)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(false)]
		public System.Guid Key
		{
			// The primary key is read without a fallback argument, unlike most other columns in
			// this class.
			get { return GetRowValue<System.Guid>("Key");}
			set { SetRowValue("Key" ,value);}
		}
		
		/// <summary>
		/// type of app: 1=disposal app; 2=invocing app
		/// </summary>
		[DisplayName("Applikationstyp")]
		[Description("Feld: AppType. type of app: 1=disposal app; 2=invocing app <caption=Applikationstyp> <fielduse=edit> <prompt=Typ der Applikation (Fakturierung vs. Entsorgungsapp> <sort=2>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Applikationstyp", Description = "type of app: 1=disposal app; 2=invocing app", ShortName = "Applikationstyp", Prompt = "Typ der Applikation (Fakturierung vs. Entsorgungsapp", Order = 2, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "AppType", Usage= Usage.Edit)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public int AppType
		{
			// Passes 1 as the fallback argument, so the disposal app value is the one supplied for
			// this column when no other value is read.
			get { return GetRowValue<int>("AppType", 1); }
			set { SetRowValue("AppType", value); }
		}		
		
		[DisplayName("Modulnummer")]
		[Description("Feld: ModuleNbr. <caption=Modulnummer> <fielduse=hidden> <prompt=Nummer des Modul> <sort=3>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Modulnummer", ShortName = "Modulnummer", Prompt = "Nummer des Modul", AutoGenerateField=false, AutoGenerateFilter=false)]
		[EntityMemberMetadata(FieldName = "ModuleNbr", Usage = Usage.Hidden, NoSearch = true, NoFilter = true, IsForeignKey = true, PkTableName = @"tblSystemModules", PkFieldName = "ModuleNbr")]
		[System.ComponentModel.DataAnnotations.Editable(false)]
		[Browsable(false)]
		public int ModuleNbr
		{
			// Plain foreign key into tblSystemModules; it is hidden and marked not editable, and
			// the related record is reached through Module.
			get { return GetRowValue<int>("ModuleNbr", default(int)); }
			// The third argument names the "Module" relation, which ties this key column to the
			// relation object read and stored by the Module getter.
			set { SetRowValue("ModuleNbr", value, "Module"); }
		}
		
		/// <summary>
		/// Carries the same ModuleNbr field metadata as the key column, but is the browsable and
		/// editable entry shown with Order 3.
		/// </summary>
		[DisplayName("Modulnummer")]
		[Description("Feld: ModuleNbr. <caption=Modulnummer> <fielduse=hidden> <prompt=Nummer des Modul> <sort=3>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Modulnummer", ShortName = "Modulnummer", Prompt = "Nummer des Modul", Order = 3, AutoGenerateField=false, AutoGenerateFilter=false)]
		[EntityMemberMetadata(FieldName = "ModuleNbr", Usage = Usage.Hidden, NoSearch = true, NoFilter = true, IsForeignKey = true, PkTableName = @"tblSystemModules", PkFieldName = "ModuleNbr")]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public DataRowObject Module
		{
			// Getter only: the relation is resolved on demand and is never assigned from outside.
			get 
			{
				// Only looks up the module when no relation object is stored yet, so later reads
				// reuse the stored object.
				if (GetRelObject<DataRowObject>("Module") == null) 
				{
					// Each link of the chain is checked in turn; a missing manager, application or
					// settings manager returns null and stores nothing, so the lookup is tried
					// again on the next read.
					if (Manager == null) return null;
					if (Manager.Application == null) return null;
					if (Manager.Application.AppSettingsManager == null) return null;
					// Searches the system modules for the row whose ModuleNbr equals this row's
					// value; if FindItem finds none, the stored relation stays null and the search
					// repeats on every read.
					SetRelObject("Module", Manager.Application.AppSettingsManager.SystemModules.FindItem("ModuleNbr", ModuleNbr));
				}
				// Reads the relation again after storing it, so the caller always gets what
				// GetRelObject holds.
				return GetRelObject<DataRowObject>("Module"); 
			}
		}
		
		/// <summary>
		/// UI Object identifacation based on Path beginning with windowname, example winName.ButtonName or WinName.TabCtrlName.TabitemName
		/// </summary>
		[DisplayName("UI Objekt identifikation")]
		[Description("Feld: UiIdentification. UI Object identifacation based on Path beginning with windowname, example winName.ButtonName or WinName.TabCtrlName.TabitemName <caption=UI Objekt identifikation> <fielduse=edit> <prompt=UI Objekt identifikation> <sort=4>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "UI Objekt identifikation", Description = "UI Object identifacation based on Path beginning with windowname, example winName.ButtonName or WinName.TabCtrlName.TabitemName", ShortName = "UI Objekt identifikation", Prompt = "UI Objekt identifikation", Order = 4, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "UiIdentification", Usage= Usage.Edit, MaxLength = 500)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public string UiIdentification
		{
			// Passes an empty string as the fallback, which ToString relies on for its result.
			get { return GetRowValue<string>("UiIdentification", @""); }
			set { SetRowValue("UiIdentification", value); }
		}		
		
		/// <summary>
		/// UI Object Type 1=Window, 2=Button, 3=Tab, 4=MenuItem usw.
		/// </summary>
		[DisplayName("UI Typ")]
		[Description("Feld: UiObjType. UI Object Type 1=Window, 2=Button, 3=Tab, 4=MenuItem usw. <caption=UI Typ> <fielduse=edit> <prompt=UI Typ zur Information> <sort=5>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "UI Typ", Description = "UI Object Type 1=Window, 2=Button, 3=Tab, 4=MenuItem usw.", ShortName = "UI Typ", Prompt = "UI Typ zur Information", Order = 5, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "UiObjType", Usage= Usage.Edit)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public int UiObjType
		{
			// Passes the type's default of 0 as the fallback; per its summary the value is
			// informational and no code here acts on it.
			get { return GetRowValue<int>("UiObjType", default(int)); }
			set { SetRowValue("UiObjType", value); }
		}		
		
		/// <summary>
		/// Access 0=Show enable; 1=show disable 3=hidden disable
		/// </summary>
		[DisplayName("Zugriff")]
		[Description("Feld: Access. Access 0=Show enable; 1=show disable 3=hidden disable <caption=Zugriff> <fielduse=edit> <prompt=Zugriff für Modul> <sort=6>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Zugriff", Description = "Access 0=Show enable; 1=show disable 3=hidden disable", ShortName = "Zugriff", Prompt = "Zugriff für Modul", Order = 6, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "Access", Usage= Usage.Edit)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public int Access
		{
			// Passes 0 as the fallback, which the summary lists as shown and enabled; this class
			// only stores the value and does not enforce it.
			get { return GetRowValue<int>("Access", default(int)); }
			set { SetRowValue("Access", value); }
		}		
		
		/// <summary>
		/// Same value e.g. name as in the menue tree
		/// </summary>
		[DisplayName("Menuname")]
		[Description("Feld: MenuName. Same value e.g. name as in the menue tree <caption=Menuname> <fielduse=edit> <prompt=Name des Menüeintrages> <sort=7>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Menuname", Description = "Same value e.g. name as in the menue tree", ShortName = "Menuname", Prompt = "Name des Menüeintrages", Order = 7, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "MenuName", Usage= Usage.Edit, MaxLength = 100)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public string MenuName
		{
			// No fallback argument is passed, unlike UiIdentification, so this string may come
			// back null.
			get { return GetRowValue<string>("MenuName"); }
			set { SetRowValue("MenuName", value); }
		}		
		
		/// <summary>
		/// sort order used by crystal report every time generated by closing the definitionscreen
		/// </summary>
		[DisplayName("Sortierung")]
		[Description("Feld: SortOrder. sort order used by crystal report every time generated by closing the definitionscreen <caption=Sortierung> <fielduse=edit> <prompt=Sortiernummer für Crystal> <sort=8>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Sortierung", Description = "sort order used by crystal report every time generated by closing the definitionscreen", ShortName = "Sortierung", Prompt = "Sortiernummer für Crystal", Order = 8, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "SortOrder", Usage= Usage.Edit)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public int SortOrder
		{
			// Passes 0 as the fallback.
			get { return GetRowValue<int>("SortOrder", default(int)); }
			set { SetRowValue("SortOrder", value); }
		}		

		/// <summary>
		/// sort order used by crystal report every time generated by closing the definitionscreen for sorting the menue tree
		/// </summary>
		[DisplayName("Sortierung")]
		[Description("Feld: SortOrderMenu. sort order used by crystal report every time generated by closing the definitionscreen for sorting the menue tree <caption=Sortierung> <fielduse=edit> <prompt=Sortiernummer für Crystal> <sort=9>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Sortierung", Description = "sort order used by crystal report every time generated by closing the definitionscreen for sorting the menue tree", ShortName = "Sortierung", Prompt = "Sortiernummer für Crystal", Order = 9, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "SortOrderMenu", Usage= Usage.Edit)]
		[System.ComponentModel.DataAnnotations.Editable(true)]
		[Browsable(true)]
		public int? SortOrderMenu
		{
			// Declared nullable and read without a fallback, so an unset menu sort order stays
			// distinguishable from 0.
			get { return GetRowValue<int?>("SortOrderMenu"); }
			set { SetRowValue("SortOrderMenu", value); }
		}		
		
		/// <summary>
		/// View-only audit column with a getter and no setter, so callers cannot change it through
		/// this class.
		/// </summary>
		[DisplayName("Aenderungsdatum")]
		[Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=10>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Aenderungsdatum", ShortName = "Aenderungsdatum", Prompt = "Aenderungsdatum", Order = 10, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "DateEdited", Usage = Usage.View)]
		[System.ComponentModel.DataAnnotations.Editable(false)]
		[Browsable(true)]
		public DateTime DateEdited
		{
			// Passes 1 January 1900 at midnight as the fallback date.
			get { return GetRowValue<DateTime>("DateEdited", new DateTime(1900, 1, 1, 0, 0, 0));}
		}
		
		/// <summary>
		/// View-only audit column, limited to 25 characters by its metadata and exposed with no
		/// setter.
		/// </summary>
		[DisplayName("Erfasser")]
		[Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=11>")]
		[System.ComponentModel.DataAnnotations.Display(Name = "Erfasser", ShortName = "Erfasser", Prompt = "Erfasser", Order = 11, AutoGenerateField = true, AutoGenerateFilter = true)]
		[EntityMemberMetadata(FieldName = "UserEdited", Usage = Usage.View, MaxLength = 25)]
		[System.ComponentModel.DataAnnotations.Editable(false)]
		[Browsable(true)]
		public string UserEdited
		{
			// Passes "sys" as the fallback user name.
			get { return GetRowValue<string>("UserEdited", @"sys");}
		}
				
		#region Nur zur Kompatibilität in diesem Projekt

		/// <summary>
		/// Liefert einen Verweis auf den Applikationsmanager.
		/// </summary>
		[Obsolete("Bitte verwenden Sie ab sofort das Property \"Manager\"!\r\nPlease use the \"Manager\" property from now on!",false)]
		[Browsable(false)]
		[System.ComponentModel.ReadOnly(true)]
		public LicensingManager LicensingManager 
		{ 
			// Returns the same object as the Manager property; it is marked Obsolete with a
			// warning rather than an error, so existing callers still compile.
			get { return Manager; }
		}
		#endregion

        #region Artikelspezifische Funktionen

		/// <summary>
		/// Uses the UI path as the text form of the row, for example
		/// "WinName.TabCtrlName.TabitemName".
		/// </summary>
		public override string ToString()
		{
			return UiIdentification ;
		}

		
		/// <summary>
		/// Adds no checks of its own and always reports the row as valid.
		/// </summary>
		protected override bool Validating()
		{
			return true;
		}

		/// <summary>
		/// There is no dependent data to remove, so it always reports success.
		/// </summary>
		protected override bool DeleteReferenceData()
		{
			return true;
		}

		/// <summary>
		/// There is no dependent data to save, so it always reports success.
		/// </summary>
		protected override bool SaveReferenceData()
		{
			return true;
		}
		#endregion Artikelspezifische Funktionen
		
		#region Hilfsentität
		
		/// <summary>
		/// Exposes the row itself as a read-only browsable property, so a binding path can reach
		/// the whole entity object.
		/// </summary>
		[Browsable(true)]
		[System.ComponentModel.ReadOnly(true)]
		public LicenseModuleAccess Myself
		{
			get { return this; }
		}
		#endregion
	}

	/// <summary>
	/// Table: tblLicenseModuleAccess, This table defines the screens, menuepoints which have to be endbled/disabled or hidden
	/// </summary>	
	[DisplayName("Modulzugriffsdefinition")]
	[Description("Tabelle: tblLicenseModuleAccess. This table defines the screens, menuepoints which have to be endbled/disabled or hidden")]
	[GridEditable(false)]
	[EntityClassMetadata(TableName = @"tblLicenseModuleAccess", DataTableName = @"LicenseModuleAccess"
		, ConflictOption = ConflictOption.OverwriteChanges, FilteringOnServer=true)]
	public class LicenseModuleAccesses : Table<LicenseModuleAccess, LicensingManager>
	{
		#region Konstruktoren
		public LicenseModuleAccesses(LicensingManager parent, object obj = null) : base(parent) { }
		internal LicenseModuleAccesses(LicensingManager manager) : base(manager) { }
		internal LicenseModuleAccesses(LicensingManager manager, bool noLoadData) : base(manager, noLoadData) { }
		/// <summary>
		/// The null is cast to object[] to pick the base overload that takes key values, a filter
		/// expression and a sort.
		/// </summary>
		internal LicenseModuleAccesses(LicensingManager manager, string filterExpression, string sort) : base(manager, (object[])null, filterExpression, sort) { } 
		/// <summary>
		/// Same as the filter-and-sort constructor, with an empty string as the sort.
		/// </summary>
		internal LicenseModuleAccesses(LicensingManager manager, string filterExpression) : base(manager, (object[])null, filterExpression, "") { } 
		/// <summary>
		/// Builds the table from a delegate that yields entities, linked to sourceList and ordered
		/// by the given sort.
		/// </summary>
		internal LicenseModuleAccesses(LicensingManager manager, Func<IEnumerable<LicenseModuleAccess>> getList, string sort, LicenseModuleAccesses sourceList)
			: base(manager, getList, sort, sourceList) { }
		/// <summary>
		/// Same as the delegate constructor, with an empty string as the sort.
		/// </summary>
		internal LicenseModuleAccesses(LicensingManager manager, Func<IEnumerable<LicenseModuleAccess>> getList, LicenseModuleAccesses sourceList)
			: base(manager, getList, "", sourceList) { }
		#endregion Konstruktoren
		
		#region Nur zur Kompatibilität in diesem Projekt

		/// <summary>
		/// Liefert einen Verweis auf den Applikationsmanager.
		/// </summary>
		[Obsolete("Bitte verwenden Sie ab sofort das Property \"Manager\"!\r\nPlease use the \"Manager\" property from now on!",false)]
		[Browsable(false)]
		[System.ComponentModel.ReadOnly(true)]
		public LicensingManager LicensingManager 
		{ 
			// Returns the collection's Manager; it is kept with an Obsolete warning in the same
			// way as the entity's property.
			get { return Manager; }
		}
		#endregion


		#region ItemByPk - Methods
		
		/// <summary>
		/// Liefert das Item über die übergebene Primary Key Zusammensetzung.
		/// </summary>
		public LicenseModuleAccess ItemByPk( System.Guid key ) 
		{
			// Scans the loaded items in order and returns the first whose Key equals the given
			// Guid, or null when the list is empty or nothing matches. object.Equals boxes both
			// Guids and compares them by value, not by reference.
			return (Count <= 0 ? null : this.Where(itm => object.Equals(itm.Key, key)).FirstOrDefault());
		}
		#endregion
		
	}
}
