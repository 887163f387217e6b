using System.IO;
using Common.PCDWrapper;
using Common.ProcessINSFile.ProcessINSFile;

namespace CSVConverter.Viewmodel.Base
{
    /// <summary>
    /// Presenter of one plan feature or operation in the feature lists; the part-program writer
    /// (ClsWriteFeaturesToPP) reports per item whether and where it was written.
    /// </summary>
    public class ViewModelBase_Feature : ViewModelBase
    {
        public ViewModelBase_Feature(ICSVFeature featureOrOperation)
        {
            FeatureOrOperation = featureOrOperation;
        }

        /// <summary>The feature or operation shown.</summary>
        public ICSVFeature FeatureOrOperation { get; }

        /// <summary>Its ID, as the part program names it.</summary>
        public string ID => FeatureOrOperation?.ID;

        private bool _IsAlreadyPresentInPP;
        public bool IsAlreadyPresentInPP
        {
            get => _IsAlreadyPresentInPP;
            set => SetProperty(ref _IsAlreadyPresentInPP, value);
        }

        private bool _IsAlreadyPresentPartially;
        public bool IsAlreadyPresentPartially
        {
            get => _IsAlreadyPresentPartially;
            set => SetProperty(ref _IsAlreadyPresentPartially, value);
        }

        private bool _IsFeatureCouldNotBeWritten;
        public bool IsFeatureCouldNotBeWritten
        {
            get => _IsFeatureCouldNotBeWritten;
            set => SetProperty(ref _IsFeatureCouldNotBeWritten, value);
        }

        private string _ReasonWhyFeatureCouldNotBeWritten;
        public string ReasonWhyFeatureCouldNotBeWritten
        {
            get => _ReasonWhyFeatureCouldNotBeWritten;
            set => SetProperty(ref _ReasonWhyFeatureCouldNotBeWritten, value);
        }

        /// <summary>The part program the command was found in.</summary>
        private FileInfo _FileInfoPP;
        public FileInfo FileInfoPP
        {
            get => _FileInfoPP;
            set => SetProperty(ref _FileInfoPP, value);
        }

        /// <summary>Position of the command in the part program.</summary>
        private int _IndexInPP;
        public int IndexInPP
        {
            get => _IndexInPP;
            set => SetProperty(ref _IndexInPP, value);
        }

        /// <summary>The written command (or the one that failed).</summary>
        private ClsUID _UidPCDCmd;
        public ClsUID UidPCDCmd
        {
            get => _UidPCDCmd;
            set => SetProperty(ref _UidPCDCmd, value);
        }
    }
}
