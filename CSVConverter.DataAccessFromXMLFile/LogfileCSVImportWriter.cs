/*
 * Sets up the trace log file of the CSV import and lets the user open the file or its folder. The
 * constructor creates the application data folder if needed, recreates the log file and registers
 * a trace listener on it, so each later Trace.WriteLine in the process lands in that file.
 * CloseOpenFileStream ends the file stream. OpenLogfile and OpenLogfileFolder hand the file or the
 * folder to the Windows shell. All public members catch their exceptions, show them in a message
 * box and report failure through a false or null result.
 */
using System;
using System.IO;
using CSVConverter.DataAccessFromXMLFile.XMLDataAccess;
using CSVConverter.Common;
using Common.BasisKlassen;
using System.Diagnostics;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Windows;

namespace CSVConverter.DataAccessFromXMLFile
{
    /// <summary>
    /// Direkte Protokollierung auf Datenträger
    /// </summary>
    public class LogfileCSVImportWriter: ILogfileWriter
    {
        #region Konstanten
        /// <summary>
        /// zentrales Laufwerk mit Settings und Logdateien
        /// </summary>
        static DirectoryInfo LocalApplicationDataDirectoryInfo = new DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\Contoso\CSV-Converter");

        /// <summary>
        /// Logfile
        /// </summary>
        static String LogfileFullNane = LocalApplicationDataDirectoryInfo.FullName + @"\VerifyDistances_CSVImport_Logfile.txt";
        #endregion

        #region Variablen

        /// <summary>
        /// Enthält die gebundene Logdatei
        /// </summary>
        private System.IO.FileStream FileStreamLogfile;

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
        public LogfileCSVImportWriter(ref TextWriterTraceListener _TL)
        {
            string MethodenName = string.Format("{0} - {1}", "LogfileCSVImportWriter", "Sub New()");

            try
            {
                // Create runs only when the folder is missing, so the FileStream below can open a
                // file inside it.
                if (!LocalApplicationDataDirectoryInfo.Exists)
                {
                    LocalApplicationDataDirectoryInfo.Create();
                }

                // FilePath becomes the log file path itself, as GetFilename returns it, and the
                // loader is built over that same path.
                FilePath = GetFilename();
                FileLoader = new XMLFileLoader(FilePath);
                
                // Logfile neu erstellen
                FileStreamLogfile = new System.IO.FileStream(LogfileFullNane, System.IO.FileMode.Create);
                // The stream opened just above uses FileMode.Create, which empties an existing log
                // on each construction. The listener wrapping it is written back through the ref
                // parameter, so the caller holds the instance that gets registered.
                _TL = new TextWriterTraceListener(FileStreamLogfile);
                // Adding to the static Trace.Listeners makes the file a target for every Trace
                // call in the process, not only for the calls in this class.
                System.Diagnostics.Trace.Listeners.Add(_TL);
                // AutoFlush pushes each trace line to the file right after it is written, so
                // entries reach the disk without an explicit flush.
                System.Diagnostics.Trace.AutoFlush = true;
                System.Diagnostics.Trace.WriteLine(string.Format("{0} - {1} {2} ", "LogfileCSVImportWriter", LogfileFullNane, DateHelper.GetTimeStampedString("Logfile created") ));

            }
            catch (Exception ex)
            {
                // A failure at any step leaves the later fields unset. For example, if the
                // directory cannot be created, FileStreamLogfile stays null and no listener is
                // added.
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
                return;
            }
        }
        #endregion

        #region Interface-Methoden

        /// <summary>
        /// Logdatei schließen
        /// </summary>
        /// <returns></returns>
        public bool CloseOpenFileStream()
        {
            bool _bResult = false;
            string MethodenName = string.Format("{0} - {1}", "LogfileCSVImportWriter", "CloseOpenFileStream");

            try
            {
                // This trace line is written before the stream closes, so it still reaches the log
                // file through the listener.
                System.Diagnostics.Trace.WriteLine(DateHelper.GetTimeStampedString("CloseOpenFileStream"));
                // The null check covers a constructor that failed before opening the stream. In
                // that case the method still returns true.
                if (FileStreamLogfile != null)
                    FileStreamLogfile.Close();

                _bResult = true;
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
            }

            return _bResult;
        }

        /// <summary>
        /// Logdatei öffnen
        /// </summary>
        /// <returns></returns>
        public bool OpenLogfile()
        {
            bool _bResult = false;
            string MethodenName = string.Format("{0} - {1}", "LogfileCSVImportWriter", "OpenLogfile");

            try
            {
                System.Diagnostics.Trace.WriteLine(DateHelper.GetTimeStampedString("OpenLogfile"));
                if (!string.IsNullOrEmpty(LogfileFullNane))
                {
                    var proc = new System.Diagnostics.Process();
                    // ErrorDialog lets Windows show its own dialog if the file cannot be opened.
                    // UseShellExecute makes Start open the text file with its associated program
                    // instead of running it.
                    proc.StartInfo.ErrorDialog = true;
                    proc.StartInfo.FileName = LogfileFullNane;
                    proc.StartInfo.UseShellExecute = true;
                    proc.Start();
                    // True means only that Start returned without throwing, not that a viewer is
                    // showing the file.
                    _bResult = true;
                }
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
            }

            return _bResult;
        }


        /// <summary>
        /// Ordner der Logdatei öffnen
        /// </summary>
        /// <returns></returns>
        public bool OpenLogfileFolder()
        {
            bool _bResult = false;
            string MethodenName = string.Format("{0} - {1}", "LogfileCSVImportWriter", "OpenLogfileFolder");

            try
            {
                if (!string.IsNullOrEmpty(LocalApplicationDataDirectoryInfo.FullName))
                {
                    var proc = new System.Diagnostics.Process();
                    proc.StartInfo.ErrorDialog = true;
                    // Passing a directory with UseShellExecute opens it in the shell's file
                    // browser.
                    proc.StartInfo.FileName = LocalApplicationDataDirectoryInfo.FullName;
                    proc.StartInfo.UseShellExecute = true;
                    proc.Start();
                    _bResult = true;
                }
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
            }

            return _bResult;
        }

        /// <summary>
        /// Dateinamen liefern
        /// </summary>
        /// <returns></returns>
        public String GetFilename()
        {
            String _FilePath = null;
            string MethodenName = string.Format("{0} - {1}", "LogfileCSVImportWriter", "GetFilename");

            try
            {
                // Returns the static log path. The constructor uses this value for FilePath.
                _FilePath = LogfileFullNane;
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, MethodenName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
            }

            return _FilePath;
        }

        #endregion
    }
}
