/*
 * Reads an oCSVSettings object from the XML file whose path oCSVSettings.GetFilename returns, the
 * same path XMLSettingsWriter saves to. Unlike the other readers, it deserializes only after
 * checking that the path is non-empty and that the file exists. If the file is absent, the caller
 * gets default settings. Errors in the constructor and in GetSettings are shown in a message box,
 * never thrown.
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
    /// Öffnen aller Einstellungen
    /// </summary>
    public class XMLSettingsReader : ISettingsReader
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

        /// <summary>
        /// The one and only
        /// </summary>
        public XMLSettingsReader()
        {
            string MethodenName = string.Format("{0} - {1}", "XMLSettingsReader", "Sub New()");

            try
            {
                // On failure the object is still created, with FilePath null. GetSettings then
                // skips the file and returns defaults.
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
        /// Einstellungen einlesen
        /// </summary>
        /// <returns></returns>
        public global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings GetSettings()
        {
            global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings _Settings = null;
            string MethodenName = string.Format("{0} - {1}", "XMLSettingsReader", "GetSettings");

            try
            {
                System.Diagnostics.Trace.WriteLine(MethodenName);
                System.Diagnostics.Trace.WriteLine(string.Format("FilePath - {0}",FilePath ));
                // Example: with FilePath set but no file on disk, the existence check fails,
                // _Settings stays null and the default object is created below. An empty FilePath
                // takes the same route.
                if (!String.IsNullOrEmpty(FilePath))
                {
                    System.IO.FileInfo AppSettingsFile = new System.IO.FileInfo(FilePath);
                    if (AppSettingsFile.Exists)
                    {
                        _Settings = global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings.XmlDeserialize(AppSettingsFile.FullName);
                        // The file text is traced only after a successful deserialize. If this
                        // read throws, the catch returns the object already loaded.
                        System.Diagnostics.Trace.WriteLine(My.MyProject.Computer.FileSystem.ReadAllText(AppSettingsFile.FullName));
                    }
                }
                if (_Settings == null)
                    _Settings = new global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings();
            }
            catch (Exception ex)
            {
                // The result is null here when XmlDeserialize threw or when the default
                // constructor failed.
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
                return _Settings;
            }


            return _Settings;
        }

        #endregion
    }
}
