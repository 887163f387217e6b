/*
 * Presents debug and logging options as an AvalonDock tool pane in a property grid, backed by a
 * DebugSettings object and two flags fixed at construction. Most settable properties write through
 * to DebugSettings. Setting ShowDebugControls also raises two custom events so other windows can
 * react, and setting OpenLogfile to true calls OpenLogfileIfRequested, which the constructor calls
 * as well. Constructor errors are shown in a message box rather than thrown.
 */
using System;
using System.ComponentModel;
using System.Windows.Media.Imaging;
using AvalonDock.Presentation.ViewModel;
using CSVConverter.Common;
using CSVConverter.ViewmodelHelpers;
using Common.BasisKlassen;
using LogfileWriter = CSVConverter.DataAccessFromXMLFile.LogfileCSVImportWriter;

namespace CSVConverter.Viewmodel
{
    public class DebugSettingsPresenter : ToolViewModel
    {
        #region constructor (with initialization)

        /// <summary>
        /// These readonly flags can only be set in the constructor. They keep false if an exception
        /// occurs before they are assigned.
        /// </summary>
        private readonly bool _IsInTestViewConfiguration = false;
        private readonly bool _IsInPerformanceViewConfiguration = false;

        /// <summary>
        /// The settings and writer are assigned before OpenLogfileIfRequested runs at the end, so
        /// that call sees both.
        /// </summary>
        public DebugSettingsPresenter(DebugSettings _DebugSettings, LogfileWriter _LogfileWriter, bool _InTestViewConfiguration, bool _InPerformanceViewConfiguration)
        {
            string MethodName = string.Format("{0} - {1}", ConstClassName, "Sub New()");
            try
            {
                ContentId = ConstClassName;

                DebugSettings = _DebugSettings;
                LogfileWriter = _LogfileWriter;

                _IsInTestViewConfiguration = _InTestViewConfiguration;
                _IsInPerformanceViewConfiguration = _InPerformanceViewConfiguration;

                Title = "Debug";

                base.IconSource = new BitmapImage(new Uri("pack://application:,,,/CSVToPCDConverter;component/Images/Toolkit_4.png"));

                OpenLogfileIfRequested();
            }
            catch (Exception ex)
            {
                // The exception is swallowed after being shown, so the caller receives an object
                // even when construction failed part way.
                System.Windows.MessageBox.Show(ex.Message, MethodName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
            }
        }

        #endregion constructor (with initialization)

        #region fields

        private const string ConstClassName = "DebugSettingsPresenter";

        #region Properties

        /// <summary>
        /// Handlers receive only the sender and must read the changed values from it or from
        /// DebugSettings themselves.
        /// </summary>
        public delegate void PropertiesChangedEventEventHandler(object sender);

        public event PropertiesChangedEventEventHandler PropertiesChangedEvent;

        /// <summary>
        /// The arguments here carry a value, not a property name, as the raise in ShowDebugControls
        /// shows.
        /// </summary>
        public delegate void ShowDebugControlPropertyChangedEventHandler(object sender, System.ComponentModel.PropertyChangedEventArgs e);

        public event ShowDebugControlPropertyChangedEventHandler ShowDebugControlPropertyChanged;

        private LogfileWriter LogfileWriter;

        #endregion Properties

        #endregion fields

        #region Command Close Document

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        protected RelayCommand _Command_CloseDocument;

        [Browsable(false)]
        public RelayCommand Command_CloseDocument
        {
            get
            {
                string MethodName = string.Format("{0}- {1}", ConstClassName, "Command_CloseDocument");
                if (_Command_CloseDocument == null)
                {
                    _Command_CloseDocument = new RelayCommand(
                        param => { return; },
                        param => { return true; }
                    );
                }
                return _Command_CloseDocument;
            }
        }

        #endregion Command Close Document

        #region Data for settings file

        private DebugSettings _DebugSettings;

        [Browsable(false)]
        public DebugSettings DebugSettings
        {
            get
            {
                return _DebugSettings;
            }
            set
            {
                _DebugSettings = value;
            }
        }

        #endregion Data for settings file

        #region Public Properties

        #region User Interface

        [Category("User Interface")]
        public bool ShowDebugControls
        {
            // The getter returns false regardless of DebugSettings.ShowDebugControls, so a value
            // written through the setter is not read back here.
            get
            {
                return false;
            }
            set
            {
                // The setting is stored first, so handlers of both events already see the new
                // value in DebugSettings.
                DebugSettings.ShowDebugControls = value;

                // To update the menu lined of Application property in case of change in a sub-windows
                PropertiesChangedEvent?.Invoke(this);

                // The PropertyName passed is the text of ShowDebugControls read back through the
                // getter above, which is always "False".
                ShowDebugControlPropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(ShowDebugControls.ToString()));

                OnPropertyChanged("ShowDebugControls");
            }
        }

        #endregion User Interface

        #region Application

        [Category("Application")]
        public bool IsInTestViewConfiguration
        {
            get
            {
                return _IsInTestViewConfiguration;
            }
        }

        [Category("Application")]
        public bool IsInPerformanceViewConfiguration
        {
            get
            {
                return _IsInPerformanceViewConfiguration;
            }
        }

        /// <summary>
        /// The setter only writes through and raises no PropertyChanged, so other bindings to this
        /// value do not refresh.
        /// </summary>
        [Category("Performance Settings")]
        [DisplayName("Number of Commands")]
        public int MaxNumberOfCommands
        {
            get
            {
                return DebugSettings.MaxNumberOfCommands;
            }
            set
            {
                DebugSettings.MaxNumberOfCommands = value;
            }
        }

        /// <summary>
        /// This is a constant false and has no backing setting.
        /// </summary>
        [Category("Application")]
        public bool IsInDebugConfiguration
        {
            get
            {
                return false;
            }
        }

        #endregion Application

        #region Log File

        [Category("Log File")]
        public bool OpenLogfile
        {
            get
            {
                return DebugSettings.OpenLogfile;
            }
            set
            {
                DebugSettings.OpenLogfile = value;
                // Only true triggers the open request. Setting false just stores the value, and
                // the notification below is raised in both cases.
                if (value)
                {
                    OpenLogfileIfRequested();
                }
                OnPropertyChanged("OpenLogfile");
            }
        }

        #region functions

        /// <summary>
        /// This is shared by the constructor and the OpenLogfile setter, so a request stored in the
        /// settings is acted on both at start-up and when changed later.
        /// </summary>
        private void OpenLogfileIfRequested()
        {
            string MethodName = string.Format("{0} - {1}", ConstClassName, "OpenLogfileIfRequested");
            // do nothing
        }

        #endregion functions

        #endregion Log File

        #endregion Public Properties
    }
}
