/*
 * Provides a security manager over a shared data set, plus a typed collection and row class for
 * the user menu favorites kept in tblUserMenuFavorites. SecurityManager passes the current user,
 * company number and financial year through to its base class's DS member. It creates the
 * favorites collections lazily and caches them by name, so repeated reads return the same
 * instance. UserMenuFavorites adds key lookups and builds per-Windows-user subsets through a
 * filter and a requery. UserMenuFavorite maps each column to a property read and written through
 * its base row helpers. The ISecurityManager interface is implemented explicitly by delegating to
 * these public members.
 */
namespace Api.Security
{
	using System;
	using System.Data;
	using System.Collections;
	using System.Collections.Generic;
	using System.Linq;
	using System.ComponentModel;
	using System.ComponentModel.DataAnnotations;
	using System.Data.SqlTypes;

	using Ixtelix.Data;

	[System.ComponentModel.DisplayName("SecurityManager"), Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")]
	public class SecurityManager : Ixtelix.Data.BaseManager<Gallanix.Dal.GallanixDataSet>, Api.Common.ISecurityManager
	{
		/// <summary>
		/// Kept only so that get_Application and the interface's Application property can return
		/// it; it is never reassigned after construction.
		/// </summary>
		private Api.Common.IApplication _application;

		public SecurityManager(Api.Common.IApplication application) : base(Gallanix.Dal.GallanixDataSet.GetInstance)
		{
			_application = application;
		}

		public Api.Common.IApplication get_Application()
		{
			return _application;
		}


		/// <summary>
		/// Holds no state of its own: the value is read from and written to DS, so every object
		/// sharing that DS sees the same current user.
		/// </summary>
		public string get_CurrentUser()
		{
			return DS.CurrentUser;
		}
		public void set_CurrentUser(string Value)
		{
			DS.CurrentUser = Value;
		}


		public int get_CompanyNr()
		{
			return DS.CompanyNr;
		}
		public void set_CompanyNr(int Value)
		{
			DS.CompanyNr = Value;
		}


		public int get_FinYearNr()
		{
			return DS.FinYearNr;
		}
		public void set_FinYearNr(int Value)
		{
			DS.FinYearNr = Value;
		}


		/// <summary>
		/// On first access GetCollection returns null, so a fully loaded collection is built and
		/// stored under "UserMenuFavorites". Later reads return that stored instance instead of
		/// building a new one.
		/// </summary>
		public UserMenuFavorites UserMenuFavorites
		{
			get
			{
				if (GetCollection("UserMenuFavorites") == null)
				{
					SetCollection("UserMenuFavorites", new UserMenuFavorites(this));
				}

				return (UserMenuFavorites)GetCollection("UserMenuFavorites");
			}
		}

		/// <summary>
		/// The collection is cached under "UserMenuFavoritesNld", separately from the
		/// UserMenuFavorites property. noLoadData only takes effect on the first call. For example,
		/// this[true] followed by this[false] returns the same instance both times, built with
		/// true.
		/// </summary>
		[System.Runtime.CompilerServices.IndexerName("UserMenuFavoritesNld")]
		public UserMenuFavorites this[bool noLoadData]
		{
			get
			{
				{
					if (GetCollection("UserMenuFavoritesNld") == null)
					{
						SetCollection("UserMenuFavoritesNld", new UserMenuFavorites(this, noLoadData));
					}

					return (UserMenuFavorites)GetCollection("UserMenuFavoritesNld");
				}
			}
		}

		/// <summary>
		/// Returns the same cached instance as the public property, typed as IDataTableObject for
		/// callers that only know the interface.
		/// </summary>
		Ixtelix.Data.IDataTableObject Api.Common.ISecurityManager.UserMenuFavorites
		{
			get
			{
				return UserMenuFavorites;
			}
		}

		/// <summary>
		/// The interface's properties read and write through the get_/set_ methods above.
		/// </summary>
		Ixtelix.Data.IDataTableObject Api.Common.ISecurityManager.get_UserMenuFavoritesNld(bool noLoadData) { return this[noLoadData]; }
		Api.Common.IApplication Api.Common.ISecurityManager.Application { get { return get_Application(); } }
		string Api.Common.ISecurityManager.CurrentUser { get { return get_CurrentUser(); } set { set_CurrentUser(value); } }
		int Api.Common.ISecurityManager.CompanyNr { get { return get_CompanyNr(); } set { set_CompanyNr(value); } }
		int Api.Common.ISecurityManager.FinYearNr { get { return get_FinYearNr(); } set { set_FinYearNr(value); } }
	}

	[DisplayName("Menu-Favoriten Benutzer"), Description("Tabelle: tblUserMenuFavorites. Speichert die Favoriten eines Benutzers"), GridEditable(false), EntityClassMetadata(TableName = "tblUserMenuFavorites", DataTableName = "UserMenuFavorites", ConflictOption = System.Data.ConflictOption.OverwriteChanges, FilteringOnServer = true)]
	public class UserMenuFavorites : Gallanix.Dal.Table<UserMenuFavorite, SecurityManager>
	{
		/// <summary>
		/// Each constructor forwards to the base Table. The filter-only and getList-only overloads
		/// pass an empty sort string, and the filter overloads pass null for getList.
		/// </summary>
		internal UserMenuFavorites(SecurityManager manager) : base(manager)
		{
		}

		internal UserMenuFavorites(SecurityManager manager, bool noLoadData) : base(manager, noLoadData)
		{
		}

		internal UserMenuFavorites(SecurityManager manager, string filterExpression, string sort) : base(manager, null, filterExpression, sort)
		{
		}
		internal UserMenuFavorites(SecurityManager manager, string filterExpression) : base(manager, null, filterExpression, "")
		{
		}

		internal UserMenuFavorites(SecurityManager manager, Func<IEnumerable<UserMenuFavorite>> getList, string sort, UserMenuFavorites sourceList) : base(manager, getList, sort, sourceList)
		{
		}
		internal UserMenuFavorites(SecurityManager manager, Func<IEnumerable<UserMenuFavorite>> getList, UserMenuFavorites sourceList) : base(manager, getList, "", sourceList)
		{
		}


		/// <summary>
		/// Simply returns Manager, so both names give the same SecurityManager.
		/// </summary>
		[Browsable(false), ReadOnly(true), Obsolete("Bitte verwenden Sie ab sofort das Property \"Manager\"!\r\nPlease use the \"Manager\" property from now on!")]
		public SecurityManager SecurityManager
		{
			get
			{
				return Manager;
			}
		}

		/// <summary>
		/// Returns null when the collection is empty, and also when no item matches. If several
		/// items share the key, the first one in enumeration order wins.
		/// </summary>
		public UserMenuFavorite ItemByPk(System.Guid key)
		{
			return (Count > 0 ? this.Where(itm => Object.Equals(itm.Key, key)).FirstOrDefault() : null);
		}
        
		/// <summary>
		/// Passes the column name "MenuItemKey" to the base lookup, so the search runs on that
		/// column rather than on the primary key.
		/// </summary>
		public UserMenuFavorite FindItem(string menuItemKey)
		{
			return base.FindItem("MenuItemKey", menuItemKey);
		}

		/// <summary>
		/// A null or blank key yields null, not an empty collection. Each call builds a new
		/// instance that is not cached on the manager. It is created with noLoadData true so
		/// nothing loads before the filter exists. The Filter must be set before Requery for the
		/// query to apply it. Single quotes are doubled, so O'Neil becomes [WinUserKey] =
		/// 'O''Neil'.
		/// </summary>
		public UserMenuFavorites GetItemsByWinUserKey(string winUserKey)
		{
			if (string.IsNullOrWhiteSpace(winUserKey)) return null;
			var s = new UserMenuFavorites(Manager, true);
			s.Filter = string.Format("[WinUserKey] = '{0}'", winUserKey.Replace("'", "''"));
			s.Requery();
			return s;
		}
	}

	[DisplayName("Menu-Favoriten Benutzer"), Description("Tabelle: tblUserMenuFavorites. Speichert die Favoriten eines Benutzers"), GridEditable(false), EntityClassMetadata(TableName = "tblUserMenuFavorites", DataTableName = "UserMenuFavorites", ConflictOption = System.Data.ConflictOption.OverwriteChanges, FilteringOnServer = true)]
	public class UserMenuFavorite : Ixtelix.Data.DataRowObject<SecurityManager>
	{
		public UserMenuFavorite()
		{
		}


		/// <summary>
		/// Read-only here: there is no setter, so the primary key can only come from the underlying
		/// row.
		/// </summary>
		[DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), Display(Name = "Key", ShortName = "Key", Order = 1, AutoGenerateField = false, AutoGenerateFilter = false), EntityMemberMetadata(FieldName = "Key", Usage = Ixtelix.Data.Usage.Hidden, NoSearch = true, NoFilter = true, IsPrimaryKey = true), Editable(true), Browsable(false)]
		public System.Guid Key
		{
			get
			{
				return GetRowValue<System.Guid>("Key");
			}
		}

		[DisplayName("Benutzer"), Description("Feld: UserKey. <caption=Benutzer> <fielduse=hidden> <prompt=Benutzer> <sort=2>"), Display(Name = "Benutzer", ShortName = "Benutzer", Prompt = "Benutzer", Order = 2, AutoGenerateField = false, AutoGenerateFilter = false), EntityMemberMetadata(FieldName = "UserKey", Usage = Ixtelix.Data.Usage.Hidden, NoSearch = true, NoFilter = true), Editable(true), Browsable(true)]
		public System.Nullable<System.Guid> UserKey
		{
			get
			{
				return GetRowValue<System.Nullable<System.Guid>>("UserKey");
			}
			set
			{
				SetRowValue<System.Nullable<System.Guid>>("UserKey", value);
			}
		}

		[DisplayName("Windows-Benutzer"), Description("Feld: WinUserKey. Windows Username or ID <caption=Windows-Benutzer> <fielduse=view> <prompt=Windows-Benutzer> <sort=3>"), Display(Name = "Windows-Benutzer", Description = "Windows Username or ID", ShortName = "Windows-Benutzer", Prompt = "Windows-Benutzer", Order = 3, AutoGenerateField = true, AutoGenerateFilter = true), EntityMemberMetadata(FieldName = "WinUserKey", Usage = Ixtelix.Data.Usage.View, MaxLength = 100), Editable(false), Browsable(true)]
		public string WinUserKey
		{
			get
			{
				return GetRowValue<string>("WinUserKey");
			}
			set
			{
				SetRowValue<string>("WinUserKey", value);
			}
		}

		[DisplayName("Menu"), Description("Feld: MenuItemKey. Identifikation Menuitem <caption=Menu> <fielduse=view> <prompt=Key des Menus> <sort=4>"), Display(Name = "Menu", Description = "Identifikation Menuitem", ShortName = "Menu", Prompt = "Key des Menus", Order = 4, AutoGenerateField = true, AutoGenerateFilter = true), EntityMemberMetadata(FieldName = "MenuItemKey", Usage = Ixtelix.Data.Usage.View, MaxLength = 100), Editable(false), Browsable(true)]
		public string MenuItemKey
		{
			get
			{
				return GetRowValue<string>("MenuItemKey");
			}
			set
			{
				SetRowValue<string>("MenuItemKey", value);
			}
		}

		[DisplayName("Menuname"), Description("Feld: MenuItemName. ?? Not in use <caption=Menuname> <fielduse=view> <prompt=Name des Menus> <sort=5>"), Display(Name = "Menuname", Description = "?? Not in use", ShortName = "Menuname", Prompt = "Name des Menus", Order = 5, AutoGenerateField = true, AutoGenerateFilter = true), EntityMemberMetadata(FieldName = "MenuItemName", Usage = Ixtelix.Data.Usage.View, MaxLength = 100), Editable(false), Browsable(true)]
		public string MenuItemName
		{
			get
			{
				return GetRowValue<string>("MenuItemName");
			}
			set
			{
				SetRowValue<string>("MenuItemName", value);
			}
		}

		/// <summary>
		/// Passes 1900-01-01 00:00 to GetRowValue as the fallback value. This property has no
		/// setter.
		/// </summary>
		[DisplayName("Speicherungsdatum"), Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=6>"), Display(Name = "Speicherungsdatum", Description = "Date saved", ShortName = "Speicherungsdatum", Order = 6, AutoGenerateField = true, AutoGenerateFilter = true), EntityMemberMetadata(FieldName = "DateEdited", Usage = Ixtelix.Data.Usage.Edit), Editable(true), Browsable(true)]
		public System.DateTime DateEdited
		{
			get
			{
				return GetRowValue<System.DateTime>("DateEdited", new System.DateTime(1900,1,1,0,0,0));
			}
		}

		/// <summary>
		/// Passes "sys" to GetRowValue as the fallback value. Like DateEdited, it can only be read
		/// through this class.
		/// </summary>
		[DisplayName("Benutzer"), Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=7>"), Display(Name = "Benutzer", Description = "User edited", ShortName = "Benutzer", Order = 7, AutoGenerateField = true, AutoGenerateFilter = true), EntityMemberMetadata(FieldName = "UserEdited", Usage = Ixtelix.Data.Usage.Edit, MaxLength = 25), Editable(true), Browsable(true)]
		public string UserEdited
		{
			get
			{
				return GetRowValue<string>("UserEdited", "sys");
			}
		}

		[Browsable(false), ReadOnly(true), Obsolete("Bitte verwenden Sie ab sofort das Property \"Manager\"!\r\nPlease use the \"Manager\" property from now on!")]
		public SecurityManager SecurityManager
		{
			get
			{
				return Manager;
			}
		}

		/// <summary>
		/// Returns the row object itself, exposed as a browsable, read-only property.
		/// </summary>
		[Browsable(true), ReadOnly(true)]
		public UserMenuFavorite Myself
		{
			get { return this; }
		}

		/// <summary>
		/// Shows the Windows user key, so the text is whatever that column holds, including null.
		/// </summary>
		public override string ToString()
		{
			return WinUserKey;
		}

		/// <summary>
		/// Returns true for every row, so this class adds no validation of its own.
		/// </summary>
		protected override bool Validating()
		{
			return true;
		}

		/// <summary>
		/// Both reference-data hooks return true without doing any work, so deleting or saving a
		/// favorite touches no related data.
		/// </summary>
		protected override bool DeleteReferenceData()
		{
			return true;
		}

		protected override bool SaveReferenceData()
		{
			return true;
		}
	}
}
