/*
 * Holds the 26 parameters of an IGES global section and turns them into fixed-width records. The
 * constructor fills in defaults, and callers change values through the properties.
 * CreateHeaderList must run first, because it renders each parameter as text in a fixed order.
 * GreateHeaderLines then joins that list with commas, ends it with a semicolon and cuts it into
 * 72-column pieces, each tagged "G" and a 7-wide sequence number. The three index arrays tie a
 * list position to its parameter kind, so both methods depend on the list order staying the same.
 * Errors are shown in a message box, and the partly built list is returned.
 */
namespace Common.ExportToIGES
{
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Runtime;
    using System.Windows;

    public class clsIgesHeader : clsIgesBase
    {
        /// <summary>
        /// Lists the one-based positions in the CreateHeaderList output whose entry is a string
        /// parameter. GreateHeaderLines tests i + 1 against it. Together with IntegerIndex and
        /// RealIndex, the constructor covers each position from 1 to 26 exactly once.
        /// </summary>
        private int[] StringIndex;
        /// <summary>
        /// Lists the one-based positions that hold integer parameters, such as 7 for the integer
        /// bit count and 14 for UnitFlags.
        /// </summary>
        private int[] IntegerIndex;
        /// <summary>
        /// Lists the one-based positions that hold real parameters: 13 for ModelSpaceScale, 17 for
        /// the line weight width, and 19 and 20 for the resolution and the maximum coordinate.
        /// </summary>
        private int[] RealIndex;
        private string _ParameterDelimiterCharacter;
        private string _RecordDelimiterCharacter;
        private string _ProductIdentificationFromSendingSystem;
        private string _FileName;
        private string _NativeSystemID;
        private string _PreprocessorVersion;
        private int _NumberOfBinaryBitsForIntegerPepresentation;
        private int _MaxPowerRepresentableInASinglePrecisionFloatingPointNumber;
        private int _NumberOfSignificantDigitsInASinglePrecisionFloatingPointNumber;
        private int _MaxPowerRepresentableInADoublePrecisionFloatingPointNumber;
        private int _NumberOfSignificantDigitsInADoublePrecisionFloatingPointNumber;
        private string _ProductIdentificationForTheReceivingSystem;
        private double _ModelSpaceScale;
        private int _UnitFlags;
        private string _UnitString;
        /// <summary>
        /// This is nullable so that an unset value renders as an empty parameter, because Nullable
        /// ToString gives an empty string when no value is held.
        /// </summary>
        private int? _MaximumNumberOfLineWeightGradations;
        private double? _WidthOfMaximumLineWeightInUnits;
        /// <summary>
        /// The constructor does not set this, so it stays null until assigned. GetHollerithString
        /// passes null through, and the join writes it as an empty parameter.
        /// </summary>
        private string _DateAndTimeOfExchangeFileGeneration;
        private double _MinimumResolutionOrGranularityOfTheModel;
        /// <summary>
        /// The constructor does not set this, so it keeps 0.0 and is written as 0.000000.
        /// </summary>
        private double _ApproximateMaximumCoordinateValueOccurringInTheModel;
        /// <summary>
        /// Like AuthorsOrganization, this is left null by the constructor and comes out as an empty
        /// parameter.
        /// </summary>
        private string _NameOfAuthor;
        private string _AuthorsOrganization;
        private int _FlagValueCorrespondingToTheVersionOfTheSpecification;
        private int _FlagValueCorrespondingToTheDraftingStandard;
        private string _DateAndTimeTheModelWasCreatedOrLastModified;
        private string _DescriptorIndicatingApplicationProtocol;

        public clsIgesHeader()
        {
            // The position numbers follow the Add order in CreateHeaderList. If a parameter is
            // added, removed or moved there, these arrays must change with it.
            this.StringIndex = new int[] { 1, 2, 3, 4, 5, 6, 12, 15, 18, 21, 22, 25, 26 };
            this.IntegerIndex = new int[] { 7, 8, 9, 10, 11, 14, 16, 23, 24 };
            this.RealIndex = new int[] { 13, 17, 19, 20 };
            // These are written as the Hollerith strings 1H, and 1H;. GreateHeaderLines uses
            // literal "," and ";" instead of these properties, so changing them alters only the
            // first two parameters.
            this.ParameterDelimiterCharacter = ",";
            this.RecordDelimiterCharacter = ";";
            this.ProductIdentificationFromSendingSystem = string.Empty;
            this.FileName = string.Empty;
            this.NativeSystemID = string.Empty;
            this.PreprocessorVersion = string.Empty;
            // These defaults become the text of parameters 7 to 11, which reads 7,38,7,38,14 once
            // joined.
            this.NumberOfBinaryBitsForIntegerPepresentation = 7;
            this.MaxPowerRepresentableInASinglePrecisionFloatingPointNumber = 38;
            this.NumberOfSignificantDigitsInASinglePrecisionFloatingPointNumber = 7;
            this.MaxPowerRepresentableInADoublePrecisionFloatingPointNumber = 38;
            this.NumberOfSignificantDigitsInADoublePrecisionFloatingPointNumber = 14;
            this.ProductIdentificationForTheReceivingSystem = string.Empty;
            // Scale 1.0, unit flag 2 and unit name MM render as 1.000000, 2 and 2HMM.
            this.ModelSpaceScale = 1.0;
            this.UnitFlags = 2;
            this.UnitString = "MM";
            // Both fields are assigned directly and stay null, so parameters 16 and 17 come out
            // empty.
            this._MaximumNumberOfLineWeightGradations = null;
            this._WidthOfMaximumLineWeightInUnits = null;
            this.MinimumResolutionOrGranularityOfTheModel = 0.01;
            // Parameters 23 and 24 default to 5 and 0.
            this.FlagValueCorrespondingToTheVersionOfTheSpecification = 5;
            this.FlagValueCorrespondingToTheDraftingStandard = 0;
            this.DateAndTimeTheModelWasCreatedOrLastModified = string.Empty;
            this.DescriptorIndicatingApplicationProtocol = string.Empty;
        }

        public string ParameterDelimiterCharacter
        {
            get
            {
                return this._ParameterDelimiterCharacter;
            }
            set
            {
                this._ParameterDelimiterCharacter = value;
            }
        }

        public string RecordDelimiterCharacter
        {
            get
            {
                return this._RecordDelimiterCharacter;
            }
            set
            {
                this._RecordDelimiterCharacter = value;
            }
        }

        public string ProductIdentificationFromSendingSystem
        {
            get
            {
                return this._ProductIdentificationFromSendingSystem;
            }
            set
            {
                this._ProductIdentificationFromSendingSystem = value;
            }
        }

        public string FileName
        {
            get
            {
                return this._FileName;
            }
            set
            {
                this._FileName = value;
            }
        }

        public string NativeSystemID
        {
            get
            {
                return this._NativeSystemID;
            }
            set
            {
                this._NativeSystemID = value;
            }
        }

        public string PreprocessorVersion
        {
            get
            {
                return this._PreprocessorVersion;
            }
            set
            {
                this._PreprocessorVersion = value;
            }
        }

        public int NumberOfBinaryBitsForIntegerPepresentation
        {
            get
            {
                return this._NumberOfBinaryBitsForIntegerPepresentation;
            }
            set
            {
                this._NumberOfBinaryBitsForIntegerPepresentation = value;
            }
        }

        public int MaxPowerRepresentableInASinglePrecisionFloatingPointNumber
        {
            get
            {
                return this._MaxPowerRepresentableInASinglePrecisionFloatingPointNumber;
            }
            set
            {
                this._MaxPowerRepresentableInASinglePrecisionFloatingPointNumber = value;
            }
        }

        public int NumberOfSignificantDigitsInASinglePrecisionFloatingPointNumber
        {
            get
            {
                return this._NumberOfSignificantDigitsInASinglePrecisionFloatingPointNumber;
            }
            set
            {
                this._NumberOfSignificantDigitsInASinglePrecisionFloatingPointNumber = value;
            }
        }

        public int MaxPowerRepresentableInADoublePrecisionFloatingPointNumber
        {
            get
            {
                return this._MaxPowerRepresentableInADoublePrecisionFloatingPointNumber;
            }
            set
            {
                this._MaxPowerRepresentableInADoublePrecisionFloatingPointNumber = value;
            }
        }

        public int NumberOfSignificantDigitsInADoublePrecisionFloatingPointNumber
        {
            get
            {
                return this._NumberOfSignificantDigitsInADoublePrecisionFloatingPointNumber;
            }
            set
            {
                this._NumberOfSignificantDigitsInADoublePrecisionFloatingPointNumber = value;
            }
        }

        public string ProductIdentificationForTheReceivingSystem
        {
            get
            {
                return this._ProductIdentificationForTheReceivingSystem;
            }
            set
            {
                this._ProductIdentificationForTheReceivingSystem = value;
            }
        }

        public double ModelSpaceScale
        {
            get
            {
                return this._ModelSpaceScale;
            }
            set
            {
                this._ModelSpaceScale = value;
            }
        }

        public int UnitFlags
        {
            get
            {
                return this._UnitFlags;
            }
            set
            {
                this._UnitFlags = value;
            }
        }

        public string UnitString
        {
            get
            {
                return this._UnitString;
            }
            set
            {
                this._UnitString = value;
            }
        }

        public int? MaximumNumberOfLineWeightGradations
        {
            get
            {
                return this._MaximumNumberOfLineWeightGradations;
            }
            set
            {
                this._MaximumNumberOfLineWeightGradations = value;
            }
        }

        public double? WidthOfMaximumLineWeightInUnits
        {
            get
            {
                return this._WidthOfMaximumLineWeightInUnits;
            }
            set
            {
                this._WidthOfMaximumLineWeightInUnits = value;
            }
        }

        public string DateAndTimeOfExchangeFileGeneration
        {
            get
            {
                return this._DateAndTimeOfExchangeFileGeneration;
            }
            set
            {
                this._DateAndTimeOfExchangeFileGeneration = value;
            }
        }

        public double MinimumResolutionOrGranularityOfTheModel
        {
            get
            {
                return this._MinimumResolutionOrGranularityOfTheModel;
            }
            set
            {
                this._MinimumResolutionOrGranularityOfTheModel = value;
            }
        }

        public double ApproximateMaximumCoordinateValueOccurringInTheModel
        {
            get
            {
                return this._ApproximateMaximumCoordinateValueOccurringInTheModel;
            }
            set
            {
                this._ApproximateMaximumCoordinateValueOccurringInTheModel = value;
            }
        }

        public string NameOfAuthor
        {
            get
            {
                return this._NameOfAuthor;
            }
            set
            {
                this._NameOfAuthor = value;
            }
        }

        public string AuthorsOrganization
        {
            get
            {
                return this._AuthorsOrganization;
            }
            set
            {
                this._AuthorsOrganization = value;
            }
        }

        public int FlagValueCorrespondingToTheVersionOfTheSpecification
        {
            get
            {
                return this._FlagValueCorrespondingToTheVersionOfTheSpecification;
            }
            set
            {
                this._FlagValueCorrespondingToTheVersionOfTheSpecification = value;
            }
        }

        public int FlagValueCorrespondingToTheDraftingStandard
        {
            get
            {
                return this._FlagValueCorrespondingToTheDraftingStandard;
            }
            set
            {
                this._FlagValueCorrespondingToTheDraftingStandard = value;
            }
        }

        public string DateAndTimeTheModelWasCreatedOrLastModified
        {
            get
            {
                return this._DateAndTimeTheModelWasCreatedOrLastModified;
            }
            set
            {
                this._DateAndTimeTheModelWasCreatedOrLastModified = value;
            }
        }

        public string DescriptorIndicatingApplicationProtocol
        {
            get
            {
                return this._DescriptorIndicatingApplicationProtocol;
            }
            set
            {
                this._DescriptorIndicatingApplicationProtocol = value;
            }
        }

        /// <summary>
        /// Renders each parameter as one list entry in parameter order, 26 entries in all. Strings
        /// pass through GetHollerithString, integers through Conversions.ToString, reals through
        /// the F6 format and the two nullable values through ToString. The entries carry no
        /// delimiters, because GreateHeaderLines adds them.
        /// </summary>
        public List<string> CreateHeaderList()
        {
            List<string> headerList = new List<string>();
            string methodName = string.Format("{0} - {1}", "clsExportToIges", "CreateHeaderList");
            try
            {
                headerList.Add(base.GetHollerithString(this.ParameterDelimiterCharacter));
                headerList.Add(base.GetHollerithString(this.RecordDelimiterCharacter));
                headerList.Add(base.GetHollerithString(this.ProductIdentificationFromSendingSystem));
                headerList.Add(base.GetHollerithString(this.FileName));
                headerList.Add(base.GetHollerithString(this.NativeSystemID));
                headerList.Add(base.GetHollerithString(this.PreprocessorVersion));
                headerList.Add(Conversions.ToString(this.NumberOfBinaryBitsForIntegerPepresentation));
                headerList.Add(Conversions.ToString(this.MaxPowerRepresentableInASinglePrecisionFloatingPointNumber));
                headerList.Add(Conversions.ToString(this.NumberOfSignificantDigitsInASinglePrecisionFloatingPointNumber));
                headerList.Add(Conversions.ToString(this.MaxPowerRepresentableInADoublePrecisionFloatingPointNumber));
                headerList.Add(Conversions.ToString(this.NumberOfSignificantDigitsInADoublePrecisionFloatingPointNumber));
                headerList.Add(base.GetHollerithString(this.ProductIdentificationForTheReceivingSystem));
                // F6 writes six decimal places using the current culture, so 1.0 becomes 1.000000
                // where the decimal separator is a dot.
                headerList.Add(string.Format("{0:F6}", this.ModelSpaceScale));
                headerList.Add(Conversions.ToString(this.UnitFlags));
                headerList.Add(base.GetHollerithString(this.UnitString));
                // An unset value gives an empty entry, not 0.
                headerList.Add(this.MaximumNumberOfLineWeightGradations.ToString());
                headerList.Add(this.WidthOfMaximumLineWeightInUnits.ToString());
                headerList.Add(base.GetHollerithString(this.DateAndTimeOfExchangeFileGeneration));
                headerList.Add(string.Format("{0:F6}", this.MinimumResolutionOrGranularityOfTheModel));
                headerList.Add(string.Format("{0:F6}", this.ApproximateMaximumCoordinateValueOccurringInTheModel));
                headerList.Add(base.GetHollerithString(this.NameOfAuthor));
                headerList.Add(base.GetHollerithString(this.AuthorsOrganization));
                headerList.Add(Conversions.ToString(this.FlagValueCorrespondingToTheVersionOfTheSpecification));
                headerList.Add(Conversions.ToString(this.FlagValueCorrespondingToTheDraftingStandard));
                headerList.Add(base.GetHollerithString(this.DateAndTimeTheModelWasCreatedOrLastModified));
                headerList.Add(base.GetHollerithString(this.DescriptorIndicatingApplicationProtocol));
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return headerList;
        }

        /// <summary>
        /// Joins the entries from CreateHeaderList into records with 72 data columns, a "G" in
        /// column 73 and a right-aligned sequence number in columns 74 to 80. A record is cut
        /// whenever the running text passes 72 characters, even in the middle of a field, and the
        /// remainder starts the next record. An empty list gives no records. A null list throws
        /// inside the try, shows the message box and also returns an empty list.
        /// </summary>
        public List<string> GreateHeaderLines(List<string> _HeaderList)
        {
            List<string> headerLines = new List<string>();
            string methodName = string.Format("{0} - {1}", "clsExportToIges", "GreateHeaderLines");
            try
            {
                string aLine = string.Empty;
                // Because lastIndex is Count - 1, an empty list skips the loop and returns no
                // records.
                int lastIndex = _HeaderList.Count - 1;
                for (int i = 0; i <= lastIndex; i++)
                {
                    // This is the sequence number for a record cut in this pass. It is one more
                    // than the records already made, so the first record ends in "G      1".
                    int sequenceNumber = headerLines.Count + 1;
                    string field = _HeaderList[i];
                    // Positions are one-based, hence i + 1. For the 26-entry list from
                    // CreateHeaderList, each position is in exactly one of the three arrays, while
                    // entries beyond 26 set none of the flags.
                    bool isStringField = StringIndex.Contains<int>(i + 1);
                    bool isIntegerField = IntegerIndex.Contains<int>(i + 1);
                    bool isRealField = RealIndex.Contains<int>(i + 1);
                    // The first field has no leading comma, the last one gets a closing ";" and
                    // the rest are preceded by ",". For example, fields "1H," and "1H;" start the
                    // line as "1H,,1H;".
                    if (i == 0)
                    {
                        aLine = field;
                    }
                    else if (i == (_HeaderList.Count - 1))
                    {
                        aLine = aLine + string.Format(",{0};", field);
                    }
                    else
                    {
                        aLine = aLine + string.Format(",{0}", field);
                    }
                    // A cut is made only after a whole field has been appended, and it falls at
                    // exactly 72 characters. For example, text of 75 characters gives a record
                    // holding the first 72 characters plus G and the sequence number, 80
                    // characters in all, and carries 3 characters over.
                    if (aLine.Length > 72)
                    {
                        // A cut happens only for entries whose position appears in one of the
                        // index arrays. For any other position the text keeps growing until a
                        // later typed field is appended.
                        if (isStringField || isIntegerField || isRealField)
                        {
                            string LeftHandSide = aLine.Substring(0, 72);
                            string RightHandSide = aLine.Substring(72, aLine.Length - 72);
                            // PadLeft(7) right-aligns the number in seven columns, so sequence 1
                            // gives "G      1" and sequence 12 gives "G     12".
                            string record = string.Format("{0}G{1}", LeftHandSide, sequenceNumber.ToString().PadLeft(7));
                            headerLines.Add(record);
                            // Only one cut is made per field. The leftover text starts the next
                            // record, and the following fields are appended to it.
                            aLine = RightHandSide;
                        }
                    }
                    // With all defaults and dot decimals, the joined text is
                    // 1H,,1H;,,,,,7,38,7,38,14,,1.000000,2,2HMM,,,,0.010000,0.000000,,,5,0,,;
                    // which is 71 characters. No cut happens, so this branch pads the text to 72
                    // and appends "G      1" as the only record.
                    if (i == (_HeaderList.Count - 1))
                    {
                        // PadRight fills the final text with spaces to column 72. Count + 1
                        // already includes any record cut from this same field just above.
                        string lastRecord = string.Format("{0}", aLine).PadRight(72) + string.Format("G{0}", (headerLines.Count + 1).ToString().PadLeft(7));
                        headerLines.Add(lastRecord);
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is shown and not rethrown, so a caller receives whichever records were
                // finished before the error.
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return headerLines;
        }
    }
}
