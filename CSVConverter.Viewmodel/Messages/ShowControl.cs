/*
 * Holds a single show/hide flag, set by the constructor and changeable later through the Show
 * property.
 */
namespace CSVConverter.Viewmodel.Messages
{
    public class ShowControl
    {
        private bool _ShowControl;

        public ShowControl(bool _ShowControl)
        {
            Show = _ShowControl;
        }

        public bool Show
        {
            get
            {
                return _ShowControl;
            }
            set
            {
                _ShowControl = value;
            }
        }
    }
}
