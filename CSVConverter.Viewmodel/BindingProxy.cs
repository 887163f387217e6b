using System.Windows;

namespace CSVConverter.Viewmodel
{
    //https://stackoverflow.com/questions/17448720/wpf-mvvm-binding-to-window-datacontext

    /// <summary>
    /// Reference an element using the RelativeSource markup extension in a binding expression. This enables you to proxy multiple elements in a Binding Source.
    /// In effect - this is how it works: You can use the Source={x:StaticResource BindingProxy} where you need a different binding source for your item like the
    /// WPF content control, which does not concern about the DataContext of the parent in the first place.
    /// Since frameworkElement inheriting from UIElement detects the DataContext (like it should) we can "proxy" the parent DataContext - or any other property.
    /// </summary>
    public class BindingProxy : Freezable
    {
        /// <summary>
        /// As a Freezable the proxy inherits the DataContext even when declared as a resource, so
        /// bindings outside the visual tree can reach Data.
        /// </summary>
        public static readonly DependencyProperty DataProperty
            = DependencyProperty.Register("Data", typeof(object), typeof(BindingProxy), new UIPropertyMetadata(null));

        /// <summary>
        /// Freezable requires this override so WPF can clone the proxy.
        /// </summary>
        protected override Freezable CreateInstanceCore() => new BindingProxy();

        public object Data
        {
            get
            {
                return GetValue(DataProperty);
            }
            set
            {
                SetValue(DataProperty, value);
            }
        }
    }
}
