/*
 * Gives view models a common base that derives from ObservableObject for change notification and
 * adds no members of its own.
 */
using CommunityToolkit.Mvvm.ComponentModel;

namespace CSVConverter.Viewmodel.Base
{
    public class ViewModelBase : ObservableObject
    {
        #region constructor (for MVVM search list)

        public ViewModelBase()
        {
        }

        #endregion constructor (for MVVM search list)
    }
}
