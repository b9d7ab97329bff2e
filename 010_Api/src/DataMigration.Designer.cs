#pragma warning disable IDE1006

namespace Api {
    
    /// <summary>
    /// Hilfsfunktionen für die Durchführung von Datenmigrationen.
    /// </summary>
    internal static class DataMigration
    {
        
        private const string DataMigrationValueName = "IsDataMigrationActive";
        
        /// <summary>
        /// Startet die Datenmigration im angegebenen Anwendungsobjekts. Die Methode wird nur einmal ausgeführt. Nachfolgende Funktionsaufrufe haben
        /// keine Auswirkung.
        /// </summary>
        /// <param name="app">Anwendungsobjekt das migriert werden soll.</param>
        /// <returns>True, wenn alle notwendigen Datenmigrationen des Anwendungsobjekts erfolgreich abgeschlossen sind, ansonsten False.</returns>
        public static bool StartDataMigration(Application app)
        {
            if ((app == null))
            {
                throw new System.ArgumentNullException("app");
            }
            bool flag = true;
            if (IsDataMigrationActive())
            {
                flag = UpdateCleanedHashCode(app);
                if (flag)
                {
                    DeactivateDataMigration();
                }
            }
            return flag;
        }
        
        /// <summary>
        /// HashCode für die Sicherung der Konsistenz bei nachträglichen Änderungen in den bestehenden Datensätzen der Tabelle Cleaned ergänzen.
        /// </summary>
        /// <param name="app">Anwendungsobjekt für die Durchführung der Datenmigration.</param>
        /// <returns>Gibt einen Wert zurück, der angibt, ob die Datenmigration erfolgreich abgeschlossen wurde.</returns>
        public static bool UpdateCleanedHashCode(Application app)
        {
            if ((app == null))
            {
                throw new System.ArgumentNullException("app");
            }
            if ((app.ContainersCleaningManager == null))
            {
                return false;
            }
            if ((app.ContainersCleaningManager.Cleaneds.Count == 0))
            {
                return true;
            }
            return app.ContainersCleaningManager.Cleaneds.UpdateColumnsWithExpressionColumn();
        }
        
        /// <summary>
        /// Überträgt den Text aus PartName ohne Rtf-Formatierung in das Feld PartNameRaw der Belegdetails und ihrer Historie.
        /// </summary>
        /// <param name="app">Anwendungsobjekt für die Durchführung der Datenmigration.</param>
        /// <returns>Gibt einen Wert zurück, der angibt, ob die Datenmigration erfolgreich abgeschlossen wurde.</returns>
        public static bool UpdatePartNameRaw(Application app)
        {
            if ((app == null))
            {
                throw new System.ArgumentNullException("app");
            }
            if ((app.InvoiceManager == null))
            {
                return false;
            }
            if ((app.InvoiceManager.DocDetails.Count == 0))
            {
                return true;
            }
            int i = 0;
            foreach (Invoice.DocDetail item in app.InvoiceManager.DocDetails)
            {
                item.PartNameRaw = Ixtelix.Windows.Tools.StringExtensions.RtfToPlainText(item.PartName);
                i++;
                if ((((i % 50)
                            == 0)))
                {
                    item.Save(false);
                }
            }
            app.InvoiceManager.DocDetails.Save(false);
            if ((app.InvoiceManager.DocDetailHists.Count == 0))
            {
                return true;
            }
            i = 0;
            foreach (Invoice.DocDetailHist item in app.InvoiceManager.DocDetailHists)
            {
                item.PartNameRaw = Ixtelix.Windows.Tools.StringExtensions.RtfToPlainText(item.PartName);
                i++;
                if ((((i % 50)
                            == 0)))
                {
                    item.Save(false);
                }
            }
            app.InvoiceManager.DocDetailHists.Save(false);
            return true;
        }
        
        /// <summary>
        /// Prüft die Datensätze der Tabelle WasteData für die Datenmigration.
        /// </summary>
        /// <param name="app">Anwendungsobjekt für die Durchführung der Datenmigration.</param>
        /// <returns>Gibt einen Wert zurück, der angibt, ob die Datenmigration erfolgreich abgeschlossen wurde.</returns>
        public static bool UpdateWasteDataHashCode(Application app)
        {
            if ((app == null))
            {
                throw new System.ArgumentNullException("app");
            }
            if ((app.BalanceManager == null))
            {
                return false;
            }
            if ((app.BalanceManager.WasteDatas.Count == 0))
            {
                return true;
            }
            return false;
        }
        
        public static bool IsDataMigrationActive()
        {
            using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\IXTELIX\\Gallanix"))
            {
                if ((key == null))
                {
                    return false;
                }
                if ((System.Convert.ToInt32(key.GetValue(DataMigrationValueName, 0)) == 1))
                {
                    return true;
                }
            }
            return false;
        }
        
        public static void DeactivateDataMigration()
        {
            using (Microsoft.Win32.RegistryKey key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\IXTELIX\\Gallanix"))
            {
                if ((key == null))
                {
                    return;
                }
                key.SetValue(DataMigrationValueName, 0);
            }
        }
    }
}

#pragma warning restore IDE1006
