/*
 * Provides a tree-node view model for hierarchical views, with lazy loading of children through a
 * shared placeholder child. A node built with lazy loading gets the placeholder as its only child,
 * so the view can show an expander before any real children exist. Setting IsExpanded expands
 * every ancestor up to the root. If the placeholder is still the only child, it is removed and the
 * overridable LoadChildren hook fills Children. Selection, image, icon and selected-object
 * properties raise change notification, and the IEditableObject members are empty.
 */
using System.ComponentModel;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using Common.MTObservableCollection;
using CommunityToolkit.Mvvm.ComponentModel;

namespace CSVConverter.Viewmodel.Base
{
    public class ViewModelBase_TreeView : ObservableObject, IEditableObject
    {
        #region constructor (for MVVM search list)

        /// <summary>
        /// Used only to build the DummyChild sentinel, so for that instance _children and _parent
        /// stay null and its Children getter returns null.
        /// </summary>
        private ViewModelBase_TreeView()
        {
        }

        #endregion constructor (for MVVM search list)

        #region fields

        protected readonly MTObservableCollection<ViewModelBase_TreeView> _children;
        private readonly ViewModelBase_TreeView _parent;

        private bool _isExpanded;
        private bool _isSelected;

        private ViewModelBase_TreeView _SelectedObject;
        private BitmapImage _Image;
        private ImageSource _IconSource;

        /// <summary>
        /// One static sentinel is shared by every node, and HasDummyChild recognises it by
        /// reference, so a real child can never be mistaken for it.
        /// </summary>
        private static readonly ViewModelBase_TreeView DummyChild = new ViewModelBase_TreeView();

        #endregion fields

        #region constructors

        /// <summary>
        /// A null parent marks a root node, which is where the upward expansion in IsExpanded
        /// stops.
        /// </summary>
        protected ViewModelBase_TreeView(ViewModelBase_TreeView parent, bool lazyLoadChildren)
        {
            _parent = parent;

            _children = new MTObservableCollection<ViewModelBase_TreeView>();

            if (lazyLoadChildren)
            {
                _children.Add(DummyChild);
            }
        }

        #endregion constructors

        #region public properties

        /// <summary>
        /// This is true only when exactly one child is present and that child is the sentinel
        /// itself. For example, after LoadChildren adds two items the count is 2, so it is false.
        /// </summary>
        public bool HasDummyChild
            => Children.Count == 1 && Children[0] == DummyChild;

        public bool IsExpanded
        {
            get
            {
                return _isExpanded;
            }
            // The ancestor walk and the lazy-load check run on every set, even when the value is
            // unchanged or false. Each ancestor's setter repeats the walk until a node with no
            // parent is reached.
            set
            {
                if (value != _isExpanded)
                {
                    _isExpanded = value;
                    OnPropertyChanged("IsExpanded");
                }

                // Expand all the way up to the root.
                if (_isExpanded && _parent != null)
                {
                    _parent.IsExpanded = true;
                }

                // Lazy load the child items, if necessary.
                if (HasDummyChild)
                {
                    // The sentinel is removed before loading so that HasDummyChild turns false and
                    // later sets do not load again, unless LoadChildren adds the sentinel back.
                    Children.Remove(DummyChild);
                    LoadChildren();
                }
            }
        }

        public virtual bool IsSelected
        {
            get
            {
                return _isSelected;
            }
            set
            {
                if (value != _isSelected)
                {
                    _isSelected = value;
                    OnPropertyChanged("IsSelected");
                }
            }
        }

        /// <summary>
        /// The base version does nothing. Derived nodes override it to add their real children to
        /// Children when first expanded.
        /// </summary>
        protected virtual void LoadChildren()
        {
        }

        public virtual MTObservableCollection<ViewModelBase_TreeView> Children
        {
            get
            {
                return _children;
            }
        }

        public ViewModelBase_TreeView Parent
        {
            get
            {
                return _parent;
            }
        }

        /// <summary>
        /// Unlike IsExpanded and IsSelected, this setter and those of IconSource and SelectedObject
        /// raise PropertyChanged on every assignment, even when the value is the same.
        /// </summary>
        public BitmapImage Image
        {
            get
            {
                return _Image;
            }
            set
            {
                _Image = value;
                OnPropertyChanged("Image");
            }
        }

        public ImageSource IconSource
        {
            get
            {
                return _IconSource;
            }
            set
            {
                _IconSource = value;
                OnPropertyChanged("IconSource");
            }
        }

        public ViewModelBase_TreeView SelectedObject
        {
            get
            {
                return _SelectedObject;
            }
            set
            {
                _SelectedObject = value;
                OnPropertyChanged("SelectedObject");
            }
        }

        /// <summary>
        /// All three IEditableObject members are empty, so a bound grid's begin, commit or cancel
        /// of an edit leaves the node unchanged.
        /// </summary>
        public void BeginEdit()
        {
            // do nothing
        }

        public void EndEdit()
        {
            // do nothing
        }

        public void CancelEdit()
        {
            // do nothing
        }

        #endregion public properties
    }
}
