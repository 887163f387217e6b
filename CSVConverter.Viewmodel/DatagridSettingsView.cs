/*
 * Presents DataGrid display options as an AvalonDock tool pane for a property grid. Category
 * attributes group the entries, and Browsable(false) hides the settings object and the close
 * command. Each property reads and writes straight through to the DatagridSettings instance passed
 * to the constructor, so edits change that shared object at once. The constructor sets the pane
 * id, title and icon. Any exception it hits is shown in a message box instead of being thrown, so
 * the caller still gets an object, possibly only partly set up.
 */
using System;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using AvalonDock.Presentation.ViewModel;
using CSVConverter.Common;
using CSVConverter.ViewmodelHelpers;

namespace CSVConverter.Viewmodel
{
    public class DatagridSettingsView : ToolViewModel
    {
        #region constructor (with initialization)

        public DatagridSettingsView(DatagridSettings _DatagridSettings)
        {
            // The text is used only as the caption of the error message box below.
            string MethodName = string.Format("{0} - {1}", ConstClassName, "Sub New()");
            try
            {
                ContentId = ConstClassName;

                DatagridSettings = _DatagridSettings;

                Title = "Datagrid";

                // The icon is loaded from the CSVToPCDConverter assembly's resources through a
                // pack URI. If loading fails, the exception ends in the catch below after
                // ContentId, settings and title are already set.
                base.IconSource = new BitmapImage(new Uri("pack://application:,,,/CSVToPCDConverter;component/Images/config-datagrid.png"));
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(ex.Message, MethodName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation);
            }
        }

        #endregion constructor (with initialization)

        #region fields

        private const string ConstClassName = "DatagridSettingsView";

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
                // The command is created on first read and cached. Its execute action does nothing
                // and CanExecute always returns true, so a bound control stays enabled.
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

        /// <summary>
        /// The setter raises no PropertyChanged. When the object is replaced, bindings to
        /// VirtualizationMode, IsDeferredScrollingEnabled and CanContentScroll do not refresh by
        /// themselves.
        /// </summary>
        private DatagridSettings _DatagridSettings;

        [Browsable(false)]
        public DatagridSettings DatagridSettings
        {
            get
            {
                return _DatagridSettings;
            }
            set
            {
                _DatagridSettings = value;
            }
        }

        #endregion Data for settings file

        #region Public Properties

        #region virtualizing stack panel

        /// <summary>
        /// This and the other wrapped getters dereference DatagridSettings, so reading them with a
        /// null settings object throws a NullReferenceException.
        /// </summary>
        [Category("VirtualizingStackPanel")]
        public VirtualizationMode VirtualizationMode
        {
            get
            {
                return DatagridSettings.VirtualizingStackPanel_VirtualizationMode;
            }
            set
            {
                DatagridSettings.VirtualizingStackPanel_VirtualizationMode = value;
                OnPropertyChanged("VirtualizationMode");
            }
        }

        #endregion virtualizing stack panel

        #region scroll viewer

        [Category("ScrollViewer")]
        public bool IsDeferredScrollingEnabled
        {
            get
            {
                return DatagridSettings.ScrollViewer_IsDeferredScrollingEnabled;
            }
            set
            {
                DatagridSettings.ScrollViewer_IsDeferredScrollingEnabled = value;
                OnPropertyChanged("IsDeferredScrollingEnabled");
            }
        }

        [Category("ScrollViewer")]
        public bool CanContentScroll
        {
            get
            {
                return DatagridSettings.ScrollViewer_CanContentScroll;
            }
            set
            {
                DatagridSettings.ScrollViewer_CanContentScroll = value;
                OnPropertyChanged("CanContentScroll");
            }
        }

        #endregion scroll viewer

        #endregion Public Properties
    }
}
