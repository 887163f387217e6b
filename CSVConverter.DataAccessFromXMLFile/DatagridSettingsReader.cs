/*
 * Loads a DatagridSettings object from the XML file whose path DatagridSettings.GetFilename
 * supplies. The constructor fixes FilePath once and wraps it in an XMLFileLoader. GetSettings
 * reads from FilePath alone, so the constructor must have succeeded for a read to find the file.
 * Failures in both are shown in a message box instead of being thrown.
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
    /// Öffnen der Datagrid-Einstellungen
    /// </summary>
    public class DatagridSettingsReader : IDatagridSettingsReader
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
        public DatagridSettingsReader()
        {
            string MethodenName = string.Format("{0} - {1}", "XMLSettingsReader", "Sub New()");

            try
            {
                // If this throws, the catch shows the message and the object is still returned,
                // with FilePath and FileLoader left null.
                FilePath = DatagridSettings.GetFilename();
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
        public DatagridSettings GetSettings()
        {
            DatagridSettings _Settings = null;
            string MethodenName = string.Format("{0} - {1}", "XMLSettingsReader", "GetSettings");

            try
            {
                System.Diagnostics.Trace.WriteLine(MethodenName);
                // Deserializing comes first. A null result is replaced by a fresh
                // DatagridSettings, so the caller gets defaults instead of null on that path.
                _Settings = DatagridSettings.XmlDeserialize(FilePath);
                if (_Settings == null)
                    _Settings = new DatagridSettings();
                else
                {
                    // The raw file text is traced only when deserializing returned an object and
                    // the file exists, so the loaded contents appear in the trace output.
                    System.IO.FileInfo AppSettingsFile = new System.IO.FileInfo(FilePath);
                    if (AppSettingsFile.Exists)
                    System.Diagnostics.Trace.WriteLine(My.MyProject.Computer.FileSystem.ReadAllText(FilePath));
                }

            }
            catch (Exception ex)
            {
                // _Settings is still null here if XmlDeserialize threw, but it holds the loaded
                // object if only the trace read failed. Callers must therefore handle a null
                // result.
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
                return _Settings;
            }

            return _Settings;
        }

        #endregion
    }
}
