/*
 * Builds the IGES global section records from a clsIgesHeader. The constructor creates the header
 * with its default values, and callers may change the header through Header.
 * CreateIGESFormattedHeaderLines then turns the header into a list of fields and cuts that list
 * into records ending in "G" and a sequence number. Errors are shown in a message box and are not
 * rethrown.
 */
namespace Common.ExportToIGES
{
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Collections.Generic;
    using System.Runtime;
    using System.Windows;

    public class clsExportToIges
    {
        private clsIgesHeader _Header;

        public clsExportToIges()
        {
            string methodName = string.Format("{0} - {1}", "clsExportToIges", "Sub New()");
            try
            {
                this.Header = new clsIgesHeader();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
        }

        public clsIgesHeader Header
        {
            get
            {
                return this._Header;
            }
            set
            {
                this._Header = value;
            }
        }

        public List<string> CreateIGESFormattedHeaderLines()
        {
            // This stays null only when one of the calls below throws, for example when Header has
            // been set to null, because both called methods catch their own errors and return a
            // list.
            List<string> headerLines = null;
            string methodName = string.Format("{0} - {1}", "clsExportToIges", "CreateIGESFormattedHeaderLines");
            try
            {
                List<string> ArrayHeader = this.Header.CreateHeaderList();
                headerLines = this.Header.GreateHeaderLines(ArrayHeader);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return headerLines;
        }
    }
}
