/*
 * Loads a DebugSettings object from the XML file named by DebugSettings.GetFilename. The
 * constructor resolves FilePath once and wraps it in an XMLFileLoader. GetSettings reads from
 * FilePath on each call and falls back to a new DebugSettings when deserializing yields null.
 * Exceptions in both are caught and shown in a message box.
 */
using System;
using System.IO;
using CSVConverter.DataAccessFromXMLFile.XMLDataAccess;
using CSVConverter.Common;
using System.Windows;
using System.Diagnostics;

namespace CSVConverter.DataAccessFromXMLFile
{
    /// <summary>
    /// Öffnen der Debug-Einstellungen
    /// </summary>
    public class DebugSettingsReader : IDebugSettingsReader
    {
        #region Variablen

        private IXMLFileLoader _FileLoader;

        public IXMLFileLoader FileLoader
        {
            get { return _FileLoader; }
            set { _FileLoader = value; }
        }
         
        private string _FilePath;

        public string FilePath
        {
            get { return _FilePath; }
            set { _FilePath = value; }
        }

        #endregion

        #region Konstruktor

        /// <summary>
        /// The one and only
        /// </summary>
        public DebugSettingsReader()
        {
            string MethodenName = string.Format("{0} - {1}", "DebugSettingsReader", "Sub New()");

            try
            {
                // On an exception the constructor returns early, so FilePath and FileLoader keep
                // their null defaults when GetSettings runs.
                FilePath = DebugSettings.GetFilename;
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
        /// Einstellungen einlesen
        /// </summary>
        /// <returns></returns>
        public DebugSettings GetSettings()
        {
            DebugSettings _Settings = null;
            string MethodenName = string.Format("{0} - {1}", "DebugSettingsReader", "GetSettings");

            try
            {
                System.Diagnostics.Trace.WriteLine(MethodenName);
                // Order matters here: only a non-null result leads to the existence check and to
                // tracing the raw file text.
                _Settings = DebugSettings.XmlDeserialize(FilePath);
                if (_Settings == null)
                    _Settings = new DebugSettings();
                else
                {
                    System.IO.FileInfo AppSettingsFile = new System.IO.FileInfo(FilePath);
                    if (AppSettingsFile.Exists)
                        System.Diagnostics.Trace.WriteLine(My.MyProject.Computer.FileSystem.ReadAllText(FilePath));
                }

            }
            catch (Exception ex)
            {
                // Example: if XmlDeserialize throws, _Settings is still null and null is returned.
                // If only ReadAllText throws, the deserialized object is returned.
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
                return _Settings;
            }

            return _Settings;
        }

        #endregion
    }
}
