/*
 * Gives one entry point over the data set handed to the base constructor by
 * GallanixDataSet.GetInstance, and builds one manager per business area. Each manager is built on
 * first access with this Application as its owner. It is then stored by name through
 * GetManager/SetManager and returned from that store on later calls. The explicit IApplication
 * members forward to the public properties, so callers using the interface get the same cached
 * instances. User, company, financial year and schema version are read from and written to the
 * data set, not kept here. ResetManagers empties the manager store, and the report server wrapper
 * is built lazily from this instance's user and paths.
 */
using System;
using System.IO;
using System.Collections.ObjectModel;
using Api.Address;
using Api.AppSettings;
using Api.Balance;
using Api.Base;
using Api.CarsPool;
using Api.CashDesk;
using Api.ContainersCleaning;
using Api.CrmDms;
using Api.Disposition;
using Api.Financial;
using Api.Invoice;
using Api.Licensing;
using Api.Parts;
using Api.Pricing;
using Api.Security;
using Api.StationaryWeighing;
using Api.Statistic;
using Api.TechnicalData;
using Api.Common;
using System.Reflection;
using Ixtelix.ReportServer.Api;
using Ixtelix.Windows.Controls.Core;
using Gallanix.Dal;
using Ixtelix.Data;
using System.ComponentModel;

namespace Api
{
    /// <summary>Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.</summary>
    [DisplayName("Application")]
    [Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")]
    public class Application : BaseManager<GallanixDataSet>, IApplication
    {
        /// <summary>
        /// Computed once per instance from the machine-wide application data folder, for example
        /// C:\ProgramData\Ixtelix\Gallanix on a default Windows setup. Field initializers run
        /// before the constructor body, so the value is already set when the constructor derives
        /// ReportDir from it.
        /// </summary>
        readonly string _CommonAppDataDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", "Gallanix");
        internal string CommonAppDataDir
        {
            get { return _CommonAppDataDir; }
        }

        /// <summary>
        /// Resolved relative to the running executable's folder, so the path depends on which
        /// process hosts this class, not on the working directory. For an exe in C:\App\Bin the
        /// result is C:\App\Tools\AS\StdRepGallanix.dbdmp.
        /// </summary>
        readonly string _DefaultReportsZipFilePath = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName), @"..\Tools\AS\StdRepGallanix.dbdmp"));
        internal string DefaultReportsZipFilePath
        {
            get { return _DefaultReportsZipFilePath; }
        }

        /// <summary>
        /// Reports subfolder of CommonAppDataDir, for example
        /// C:\ProgramData\Ixtelix\Gallanix\Reports. It is readonly, so it can only be assigned in
        /// the constructor, and it is handed to the report server as its ReportPath.
        /// </summary>
        readonly string ReportDir;
        /// <summary>
        /// Stays null until SetWinService is called, so WinService returns null before then.
        /// </summary>
        private IWinService _WinService;
        /// <summary>
        /// Created on the first read of ReportServer and reused afterwards; nothing in this class
        /// clears it, including ResetManagers.
        /// </summary>
        private ReportServerManager _repApp;

        /// <summary>Ermöglicht den Zugriff auf die Methoden.</summary>
        public Application()
            : base(GallanixDataSet.GetInstance)
        {
            // Assigned after the base constructor has run, while CommonAppDataDir was already
            // filled by its field initializer.
            this.ReportDir = Path.Combine(this.CommonAppDataDir, "Reports");
        }

        #region Properties
        /// <summary>
        /// Pass-throughs to the data set, so a value set here is what every manager reading DS
        /// sees. The report server only gets a copy of CurrentUser taken when it is created.
        /// </summary>
        public string CurrentUser { get { return this.DS.CurrentUser; } set { this.DS.CurrentUser = value; } }
        public int CompanyNr { get { return DS.CompanyNr; } set { DS.CompanyNr = value; } }
        public int FinYearNr { get { return DS.FinYearNr; } set { DS.FinYearNr = value; } }

        /// <summary>
        /// Every manager property repeats one pattern. A null entry means never created or cleared
        /// by ResetManagers, so a new manager owned by this instance is stored under the key, and
        /// the stored entry is read back and returned. The key string must match the name in the
        /// ResetManagers list, or a reset will not drop that manager.
        /// </summary>
        public AddressManager AddressManager
        {
            get
            {
                if (this.GetManager<AddressManager>("AddressManager") is null)
                {
                    this.SetManager("AddressManager", new AddressManager(this));
                }
                return this.GetManager<AddressManager>("AddressManager");
            }
        }
        public AppSettingsManager AppSettingsManager
        {
            get
            {
                if (this.GetManager<AppSettingsManager>("AppSettingsManager") is null)
                {
                    this.SetManager("AppSettingsManager", new AppSettingsManager(this));
                }
                return this.GetManager<AppSettingsManager>("AppSettingsManager");
            }
        }
        public BalanceManager BalanceManager
        {
            get
            {
                if (this.GetManager<BalanceManager>("BalanceManager") is null)
                {
                    this.SetManager("BalanceManager", new BalanceManager(this));
                }
                return this.GetManager<BalanceManager>("BalanceManager");
            }
        }
        public BaseDataManager BaseDataManager
        {
            get
            {
                if (this.GetManager<BaseDataManager>("BaseDataManager") is null)
                {
                    this.SetManager("BaseDataManager", new BaseDataManager(this));
                }
                return this.GetManager<BaseDataManager>("BaseDataManager");
            }
        }
        public CarsPoolManager CarsPoolManager
        {
            get
            {
                if (this.GetManager<CarsPoolManager>("CarsPoolManager") is null)
                {
                    this.SetManager("CarsPoolManager", new CarsPoolManager(this));
                }
                return this.GetManager<CarsPoolManager>("CarsPoolManager");
            }
        }
        public CashDeskManager CashDeskManager
        {
            get
            {
                if (this.GetManager<CashDeskManager>("CashDeskManager") is null)
                {
                    this.SetManager("CashDeskManager", new CashDeskManager(this));
                }
                return this.GetManager<CashDeskManager>("CashDeskManager");
            }
        }
        public ContainersCleaningManager ContainersCleaningManager
        {
            get
            {
                if (this.GetManager<ContainersCleaningManager>("ContainersCleaningManager") is null)
                {
                    this.SetManager("ContainersCleaningManager", new ContainersCleaningManager(this));
                }
                return this.GetManager<ContainersCleaningManager>("ContainersCleaningManager");
            }
        }
        public CrmDmsManager CrmDmsManager
        {
            get
            {
                if (this.GetManager<CrmDmsManager>("CrmDmsManager") is null)
                {
                    this.SetManager("CrmDmsManager", new CrmDmsManager(this));
                }
                return this.GetManager<CrmDmsManager>("CrmDmsManager");
            }
        }
        public DispositionManager DispositionManager
        {
            get
            {
                if (this.GetManager<DispositionManager>("DispositionManager") is null)
                {
                    this.SetManager("DispositionManager", new DispositionManager(this));
                }
                return this.GetManager<DispositionManager>("DispositionManager");
            }
        }
        public FinancialManager FinancialManager
        {
            get
            {
                if (this.GetManager<FinancialManager>("FinancialManager") is null)
                {
                    this.SetManager("FinancialManager", new FinancialManager(this));
                }
                return this.GetManager<FinancialManager>("FinancialManager");
            }
        }
        public InvoiceManager InvoiceManager
        {
            get
            {
                if (this.GetManager<InvoiceManager>("InvoiceManager") is null)
                {
                    this.SetManager("InvoiceManager", new InvoiceManager(this));
                }
                return this.GetManager<InvoiceManager>("InvoiceManager");
            }
        }
        public LicensingManager LicensingManager
        {
            get
            {
                if (this.GetManager<LicensingManager>("LicensingManager") is null)
                {
                    this.SetManager("LicensingManager", new LicensingManager(this));
                }
                return this.GetManager<LicensingManager>("LicensingManager");
            }
        }
        public PartsManager PartsManager
        {
            get
            {
                if (this.GetManager<PartsManager>("PartsManager") is null)
                {
                    this.SetManager("PartsManager", new PartsManager(this));
                }
                return this.GetManager<PartsManager>("PartsManager");
            }
        }
        public PricingManager PricingManager
        {
            get
            {
                if (this.GetManager<PricingManager>("PricingManager") is null)
                {
                    this.SetManager("PricingManager", new PricingManager(this));
                }
                return this.GetManager<PricingManager>("PricingManager");
            }
        }
        public SecurityManager SecurityManager
        {
            get
            {
                if (this.GetManager<SecurityManager>("SecurityManager") is null)
                {
                    this.SetManager("SecurityManager", new SecurityManager(this));
                }
                return this.GetManager<SecurityManager>("SecurityManager");
            }
        }
        public StationaryWeighingManager StationaryWeighingManager
        {
            get
            {
                if (this.GetManager<StationaryWeighingManager>("StationaryWeighingManager") is null)
                {
                    this.SetManager("StationaryWeighingManager", new StationaryWeighingManager(this));
                }
                return this.GetManager<StationaryWeighingManager>("StationaryWeighingManager");
            }
        }
        public StatisticManager StatisticManager
        {
            get
            {
                if (this.GetManager<StatisticManager>("StatisticManager") is null)
                {
                    this.SetManager("StatisticManager", new StatisticManager(this));
                }
                return this.GetManager<StatisticManager>("StatisticManager");
            }
        }
        public TechnicalDataManager TechnicalDataManager
        {
            get
            {
                if (this.GetManager<TechnicalDataManager>("TechnicalDataManager") is null)
                {
                    this.SetManager("TechnicalDataManager", new TechnicalDataManager(this));
                }
                return this.GetManager<TechnicalDataManager>("TechnicalDataManager");
            }
        }
        /// <summary>
        /// The explicit interface members return the concrete properties, so access through
        /// IApplication also creates and caches through the same named store and never yields a
        /// second instance.
        /// </summary>
        IAddressManager IApplication.AddressManager
        {
            get => this.AddressManager;
        }
        IAppSettingsManager IApplication.AppSettingsManager
        {
            get => this.AppSettingsManager;
        }
        IBalanceManager IApplication.BalanceManager
        {
            get => this.BalanceManager;
        }
        IBaseDataManager IApplication.BaseDataManager
        {
            get => this.BaseDataManager;
        }
        ICarsPoolManager IApplication.CarsPoolManager
        {
            get => this.CarsPoolManager;
        }
        ICashDeskManager IApplication.CashDeskManager
        {
            get => this.CashDeskManager;
        }
        IContainersCleaningManager IApplication.ContainersCleaningManager
        {
            get => this.ContainersCleaningManager;
        }
        ICrmDmsManager IApplication.CrmDmsManager
        {
            get => this.CrmDmsManager;
        }
        IDispositionManager IApplication.DispositionManager
        {
            get => this.DispositionManager;
        }
        IFinancialManager IApplication.FinancialManager
        {
            get => this.FinancialManager;
        }
        IInvoiceManager IApplication.InvoiceManager
        {
            get => this.InvoiceManager;
        }
        ILicensingManager IApplication.LicensingManager
        {
            get => this.LicensingManager;
        }
        IPartsManager IApplication.PartsManager
        {
            get => this.PartsManager;
        }
        IPricingManager IApplication.PricingManager
        {
            get => this.PricingManager;
        }
        ISecurityManager IApplication.SecurityManager
        {
            get => this.SecurityManager;
        }
        IStationaryWeighingManager IApplication.StationaryWeighingManager
        {
            get => this.StationaryWeighingManager;
        }
        IStatisticManager IApplication.StatisticManager
        {
            get => this.StatisticManager;
        }
        ITechnicalDataManager IApplication.TechnicalDataManager
        {
            get => this.TechnicalDataManager;
        }

        /// <summary>
        /// Read from the data set on every access, never cached here.
        /// </summary>
        internal int DBSchemaVersion { get => this.DS.DBSchemaVersion; }
        int IApplication.DBSchemaVersion { get => this.DBSchemaVersion; }

        #endregion
        #region Methoden

        public ReportServerManager ReportServer
        {
            get
            {
                // Built only when first requested; later calls return the same object with the
                // settings it had at creation.
                if (_repApp is null)
                {
                    // Set through the type name, so this is a static setting for the
                    // ReportServerManager type, not for this one instance. It is set before the
                    // constructor call so it is already in place when the object is built.
                    ReportServerManager.DoNotStoreInRegistry = true;
                    // CurrentUser, ReportDir and DefaultReportsZipFilePath are copied into the
                    // report server once. If CurrentUser changes later, the report server keeps
                    // the old user.
                    _repApp = new ReportServerManager() { ImplementedInApp = AppType.Windows, CurrentUser = CurrentUser, ReportPath = ReportDir, DefaultReportsZipFilePath = DefaultReportsZipFilePath };
                }
                return _repApp;
            }
        }

        public IWinService WinService
        {
            get { return _WinService; }
        }
        /// <summary>Lädt alle Datensätze aus der Datenbank</summary>
        protected override void Init()
        {
            // The schema file path is set on the data set before base.Init runs, so the base
            // initialization already has it.
            this.DS.DbdfFilePath = Gallanix.Dal.Extensions.GetSchemaFilePath();
            base.Init();
        }
        /// <summary>
        /// Null is rejected, so once a service is set WinService never returns null again. A later
        /// call replaces the earlier service.
        /// </summary>
        internal void SetWinService(IWinService winservice)
        {
            if (winservice is null)
            {
                throw new ArgumentNullException(nameof(winservice));
            }
            _WinService = winservice;
        }
        /// <summary>
        /// Created on first access and never replaced. Code that keeps the reference or listens to
        /// its change events therefore keeps working with the one collection.
        /// </summary>
        ObservableCollection<IVatConvertion> _ItemsForVatConvertion;
        public ObservableCollection<IVatConvertion> ItemsForVatConvertion
        {
            get
            {
                if (_ItemsForVatConvertion is null)
                {
                    _ItemsForVatConvertion = new ObservableCollection<IVatConvertion>();
                }
                return _ItemsForVatConvertion;
            }
        }
        /// <summary>
        /// Uses the Attribute.GetCustomAttribute overload for members, which also searches base
        /// classes when the attribute allows inheritance. A type without GridEditableAttribute
        /// counts as not editable, and otherwise the attribute's AllowGridEditable flag decides.
        /// </summary>
        internal bool CheckGridEditable(Type type)
        {
            GridEditableAttribute attrib = (GridEditableAttribute)Attribute.GetCustomAttribute(type, typeof(GridEditableAttribute));
            if (attrib is null)
            {
                return false;
            }
            return attrib.AllowGridEditable;
        }
        /// <summary>
        /// Explicit interface member that forwards to the internal method so both routes give the
        /// same answer.
        /// </summary>
        bool IApplication.CheckGridEditable(Type type)
        {
            return CheckGridEditable(type);
        }

        /// <summary>
        /// Drops the cached managers (after an import replaced the data); each is created again on
        /// its next use.
        /// </summary>
        public void ResetManagers(bool dispose)
        {
            // The list must hold the same keys the manager properties use, because clearing works
            // by key. Setting an entry to null is what makes the next property read create a fresh
            // manager.
            foreach (string name in new[] { "AddressManager", "AppSettingsManager", "BalanceManager", "BaseDataManager", "CarsPoolManager", "CashDeskManager", "ContainersCleaningManager", "CrmDmsManager", "DispositionManager", "FinancialManager", "InvoiceManager", "LicensingManager", "PartsManager", "PricingManager", "SecurityManager", "StationaryWeighingManager", "StatisticManager", "TechnicalDataManager" })
            {
                // When dispose is true, each manager is disposed before its entry is cleared. The
                // null-conditional call skips entries that were never created and managers that do
                // not implement IDisposable.
                if (dispose) (this.GetManager<object>(name) as IDisposable)?.Dispose();
                this.SetManager(name, null);
            }
        }

        /// <summary>
        /// Starts from SystemParameter.DefaultFontInfo and, if the settings hold a non-blank font
        /// string, replaces it with the font parsed from that XML string. The result is always
        /// written to the static StringExtensions.DefaultFontSettings, which is shared by the whole
        /// process.
        /// </summary>
        public void SetDefaultStringSettings()
        {
            var defaultfont = Api.AppSettings.SystemParameter.DefaultFontInfo;
            if (this.AppSettingsManager != null)
            {
                // A blank or whitespace setting keeps the system default without attempting to
                // parse. The setting is read again inside the try to do the parsing.
                if (!string.IsNullOrWhiteSpace(Api.AppSettings.AppSettingsHelper.GetDefaultTxtRtfFont(this.AppSettingsManager)))
                {
                    try
                    {
                        // If parsing throws, the exception is swallowed and defaultfont keeps the
                        // system default, so a broken setting never stops the method.
                        defaultfont = Ixtelix.Windows.Tools.FontInfoConverter.GetFontInfoFromXmlString(Api.AppSettings.AppSettingsHelper.GetDefaultTxtRtfFont(this.AppSettingsManager));
                    }
                    catch (Exception ex)
                    {
                    }
                }
            }
            // Runs whether or not a custom font was found, so calling the method again after the
            // setting is cleared restores the system default.
            Ixtelix.Windows.Tools.StringExtensions.DefaultFontSettings = defaultfont;
        }
        #endregion
    }
}
