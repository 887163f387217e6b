/*
 * Saves an oCSVSettings object as XML to the path from oCSVSettings.GetFilename, which is where
 * XMLSettingsReader and XMLWorkspaceReader read from. The constructor catches its errors and shows
 * them, but SaveSettings does not.
 */
using System;
using CSVConverter.DataAccessFromXMLFile.XMLDataAccess;
using CSVConverter.Common;
using System.Windows;

namespace CSVConverter.DataAccessFromXMLFile
{
    /// <summary>
    /// Sichern aller Einstellungen
    /// </summary>
    public class XMLSettingsWriter : ISettingsWriter
    {
        #region Variablen

        private IXMLFileLoader _FileLoader;
        /// <summary>
        /// an die Standardimplementation XMLFileLoader weiterleiten
        /// </summary>
        public IXMLFileLoader FileLoader
        {
            get { return _FileLoader; }
            set { _FileLoader = value; }
        }

        private string _FilePath = null;

        public string FilePath
        {
            get { return _FilePath; }
            set { _FilePath = value; }
        }


        #endregion

        #region Konstruktor

        public XMLSettingsWriter()
        {
            string MethodenName = string.Format("{0} - {1}", "XMLSettingsWriter", "Sub New()");

            try
            {
                // If this fails, the message box is shown and FilePath stays null for later
                // SaveSettings calls.
                FilePath = global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings.GetFilename();
                FileLoader = new XMLFileLoader(FilePath);
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
                return;
            }
        }

       
        #endregion

        #region Interface-Methoden

        /// <summary>
        /// Einstellungen sichern
        /// </summary>
        /// <returns></returns>
        public bool SaveSettings(global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings _Settings)
        {
            // Einstellungen serialisieren
            _Settings.XMLSerialize(FilePath);
            // Any exception from serializing propagates to the caller, as does a
            // NullReferenceException for a null _Settings. True is returned only after
            // XMLSerialize completes.
            return true;
        }

        #endregion
    }
}
