using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;

using Ixtelix.Data;
using Microsoft.VisualBasic.CompilerServices;

using Gallanix.Dal;

using Api.Common;
using Api.AppSettings;

using Ixtelix.LicReader;
using System.Reflection;

namespace Api.Licensing
{
    /// <summary>
    /// LicensingManager Management Class.
    /// </summary>
    /// <remarks>
    /// Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.
    /// </remarks>
    [DisplayName("LicensingManager")]
    [Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")]

	public class LicensingManager : BaseManager<GallanixDataSet>,ILicensingManager
	{
		private SystemModules _SysModules;

		#region <Rahmenvorgabe für Lizenzierung>
		/// <summary>
		/// Liefert True, wenn es die Datei LicActive.txt im .exe-Pfad gibt</summary>
		/// <remarks>
		/// Das ist die Einstellung, ob der Lizenprüfung im Gallanix-Produkt generell aktiv ist. Dient zum
		/// Test und während der Entwicklung. False bedeutet NICHT, dass ungeprüfte Lizenz, sondern dass die Lizenzprüfung
		/// nicht aktiv ist.
		/// </remarks>
		public bool IsLicensingActive
		{
			get 
			{
				if (string.IsNullOrWhiteSpace(exePath))
					exePath = Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName);
				  
				return File.Exists(Path.Combine(exePath, "LicActive.txt"));
			}
		}
		string exePath;
		public SystemModules RootSysModules
		{
			get 
			{
				if (this._SysModules == null)
				{
					this._SysModules = new SystemModules((AppSettingsManager)Application.AppSettingsManager, @"[ParentModuleNbr] = 0 OR [ParentModuleNbr] IS NULL");
					_SysModules.Requery();

					foreach (var sm in _SysModules)
					{
						if (sm.InactiveDisposalApp) sm.AccessType = AccessType.Hidden;
						if (sm.InactiveInvoicingApp) sm.AccessTypeInvoice = AccessType.Hidden;
					}
				}
				
				return this._SysModules; 
			}
		}
        private Ixtelix.LicReader.LicReaderManager _licReaderManager;
		
        /// <summary>
        /// Diese Eigenschaft liefert die Referenz zum Manager für die .lic-Datei.</summary>
        public Ixtelix.LicReader.LicReaderManager LicReaderManager
        {
            get
            {
                if (_licReaderManager==null)
                	_licReaderManager = new Ixtelix.LicReader.LicReaderManager();
                return _licReaderManager; 
            }
        }
		public bool CheckLicense()
		{
			if (!IsLicensingActive) return true;
			
			float publishVersion;
			int M = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major;
			int N =  System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor;
			publishVersion = Conversions.ToSingle(Conversions.ToString(M) + "."+Conversions.ToString(N));
			
			//// READ THE LIC FILE
			string licPath = Path.Combine(exePath, "GALLANIX.lic");
			if (File.Exists(licPath))
			{
				ExecutionMode res;
				res = LicReaderManager.ReadLicense(licPath, "3000", publishVersion, true); // check disposal app
				if (res == ExecutionMode.InvalidLicenseFile)
					res = LicReaderManager.ReadLicense(licPath, "4000", publishVersion); // check invoice app
				switch (res)
				{
					case ExecutionMode.Licensed:
						
						string _currApp = LicReaderManager.License.APPCode;
						foreach (LicensedModule x in LicReaderManager.ValidModules)
						{
							SystemModule _sys = RootSysModules.Find(x.Code);
							if (_sys != null)
							{
								if (Operators.CompareString(_currApp, "3000", false) == 0)
									_sys.AccessType = AccessType.Visible;
								else if (Operators.CompareString(_currApp, "4000", false) == 0)
									_sys.AccessTypeInvoice = AccessType.Visible;
							}
						}
						return true;
					case ExecutionMode.LicenseVersionExpired:
					case ExecutionMode.LicenseExpired:
						return false;
				}
				return false;
			}
			else
				return false;
		}
		#endregion

        #region Artikelspezifische Funktionen
		
		/// <summary>
		/// Konstruktor.
		/// </summary>
		/// <param name="application">Die Applikation.</param>
		public LicensingManager(IApplication application) : base(GallanixDataSet.GetInstance)
		{
		_application= application;
		}
		
		
		
		
		/// <summary>
		/// Liefert das Ausführungsmodul Manager-Module.
		/// </summary>
		public IApplication Application
		{
			get { return this._application; }
		}
		private IApplication _application;
		
        public string CurrentUser
        {
        	get { return DS.CurrentUser; }
          	set { DS.CurrentUser = value; }
        }
		
        public int CompanyNr
        {
        	get { return DS.CompanyNr; }
          	set { DS.CompanyNr = value; }
        }
		
        public int FinYearNr
        {
        	get { return DS.FinYearNr; }
          	set { DS.FinYearNr = value; }
        }
		#endregion Artikelspezifische Funktionen
		#region Autorelations
		
		/// <summary>
		/// Liefert die Items in der Tabelle tblLicenseModuleAccess.
		/// </summary>
		public LicenseModuleAccesses LicenseModuleAccesses
		{
			get{ if (GetCollection("LicenseModuleAccesses") == null) SetCollection("LicenseModuleAccesses", new LicenseModuleAccesses(this)); return (LicenseModuleAccesses)GetCollection("LicenseModuleAccesses"); }
    	}
		
		/// <summary>
		/// Liefert die Items in der Tabelle tblLicenseModuleAccess.
		/// </summary>
		[System.Runtime.CompilerServices.IndexerName("LicenseModuleAccessesNld")]
		public LicenseModuleAccesses this[bool noLoadData]
		{
			get{ if (GetCollection("LicenseModuleAccessesNld") == null) SetCollection("LicenseModuleAccessesNld", new LicenseModuleAccesses(this, noLoadData)); return (LicenseModuleAccesses)GetCollection("LicenseModuleAccessesNld"); }
    	}
		IDataTableObject ILicensingManager.LicenseModuleAccesses { get { return LicenseModuleAccesses; }}
		IDataTableObject ILicensingManager.get_LicenseModuleAccessesNld(bool noLoadData) { return this[noLoadData]; }
		
		#endregion Autorelations
	}
}
