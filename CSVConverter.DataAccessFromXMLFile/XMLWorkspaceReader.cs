/*
 * Reads an oCSVSettings object from the same file that XMLSettingsReader uses, found through
 * oCSVSettings.GetFilename. GetSettings deserializes straight from FilePath with no check for an
 * empty path or a missing file, so that case is left to XmlDeserialize. A null result becomes a
 * default object. Errors are caught and shown in a message box.
 */
using System;
using CSVConverter.DataAccessFromXMLFile.XMLDataAccess;
using CSVConverter.Common;
using System.Windows;
using System.Diagnostics;

namespace CSVConverter.DataAccessFromXMLFile
{
    /// <summary>
    /// Öffnen aller Einstellungen
    /// </summary>
    public class XMLWorkspaceReader : ISettingsReader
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
        public XMLWorkspaceReader()
        {
            string MethodenName = string.Format("{0} - {1}", "XMLSettingsReader", "Sub New()");

            try
            {
                // If reading the filename throws, FilePath stays null and is passed as is to
                // XmlDeserialize in GetSettings.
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
                _Settings = global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings.XmlDeserialize(FilePath);
                // The file text is traced only when deserializing returned an object. There is no
                // existence check before ReadAllText here, so a read failure goes to the catch,
                // which returns the already loaded object.
                if (_Settings == null)
                    _Settings = new global::Common.ProcessINSFile.ProcessINSFile.oCSVSettings();
                else
                    System.Diagnostics.Trace.WriteLine(My.MyProject.Computer.FileSystem.ReadAllText(FilePath));

            }
            catch (Exception ex)
            {
                // _Settings is null here if XmlDeserialize threw, so callers can receive null
                // despite the default fallback.
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
                return _Settings;
            }

            return _Settings;
        }

        #endregion
    }
}
