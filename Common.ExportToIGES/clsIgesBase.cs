/*
 * Provides the Hollerith string encoding that the IGES classes deriving from this one use, such as
 * clsIgesHeader.
 */
namespace Common.ExportToIGES
{
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Runtime;
    using System.Windows;

    public class clsIgesBase
    {
        public clsIgesBase()
        {
        }
        
        public string GetHollerithString(string sValue)
        {
            string hollerithString = sValue;
            string methodName = string.Format("{0} - {1}", "clsIgesBase", "GetHollerithString");
            try
            {
                // Null or empty input is returned unchanged, so an unset value is written as an
                // empty parameter and not as "0H".
                if (string.IsNullOrEmpty(sValue))
                {
                    hollerithString = sValue;
                }
                else
                {
                    // Prefixes the character count and an "H", so "MM" becomes "2HMM" and ","
                    // becomes "1H,".
                    hollerithString = string.Format("{0}H{1}", sValue.Length, sValue);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return hollerithString;
        }
    }
}
