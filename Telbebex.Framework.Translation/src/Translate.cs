using System;
using System.Windows;
using System.Windows.Data;
using System.Windows.Markup;
using System.Reflection;
using System.ComponentModel;
using System.Runtime.CompilerServices;

using Telbebex.Framework.Translation.Resources;

namespace Telbebex.Framework.Translation
{
    /// <summary>
    /// Provides declarative members for localization.
    /// </summary>
    [MarkupExtensionReturnType(typeof(string))]
    public class Translate : MarkupExtension, INotifyPropertyChanged
    {
        private string key;
        private object value;

        private Binding provideValueBinding;

        private DependencyObject targetDependencyObject;
        private object targetObject;
        private DependencyProperty targetDependencyProperty;
        private PropertyInfo targetPropertyInfo;

        /// <summary>
        /// Initializes a new instance of the <see cref="Translate" /> class.
        /// </summary>
        public Translate() { }

        /// <summary>
        /// Gets or sets the key in the .xaml file resource that the extension will translate.
        /// </summary>
        /// <value>
        /// The key in the .xaml file resource.
        /// </value>
        public string GetString
        {
            // The key is only stored for ProvideValue to use; reading GetString always yields an
            // empty string, never the key.
            get { return string.Empty; }
            set { this.key = value; }
        }

        /// <summary>
        /// Gets the value from the <see cref="Translator"/> class.
        /// </summary>
        /// <value>
        /// The translated value.
        /// </value>
        public object Value
        {
            get { return this.value; }
        }

        public DependencyObject TranslatedValuesContainer { get; set; }

        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            // This assumes the service provider supplies an IProvideValueTarget; without one, the
            // member access below throws.
            IProvideValueTarget provideValueTarget = (IProvideValueTarget)serviceProvider.GetService(typeof(IProvideValueTarget));

            if (provideValueTarget.TargetObject is DependencyObject)
                this.targetDependencyObject = provideValueTarget.TargetObject as DependencyObject;
            else
                this.targetObject = provideValueTarget.TargetObject;

            // in a template we dont get the TargetObject or TargetProperty (they return the small private CLR class...)
            if (provideValueTarget.TargetProperty is DependencyProperty)
                this.targetDependencyProperty = provideValueTarget.TargetProperty as DependencyProperty;
            else if (provideValueTarget.TargetProperty is PropertyInfo)
                this.targetPropertyInfo = provideValueTarget.TargetProperty as PropertyInfo;

            this.value = Translator.GetString(this.key);

            //_______ get proper value to return /markup extension in a Setter/Binding situation
            if (this.targetObject != null)
            {
                // Only a target that is not a DependencyObject and is reached through a CLR
                // property can get a binding; a DependencyObject target always receives the plain
                // string.
                if (this.targetPropertyInfo != null)
                {
                    if (this.targetObject is Setter)
                    {
                        // The binding is created once and reused, so repeated ProvideValue calls
                        // on this instance return the same Binding.
                        if (this.provideValueBinding == null)
                        {
                            // so we return a Binding instead... c'mon wpf...
                            this.provideValueBinding = new Binding("Value");
                            // The binding reads Value from this instance, so it shows whatever the
                            // last ProvideValue call stored.
                            this.provideValueBinding.Source = this;
                        }
                        return this.provideValueBinding;
                    }
                    else if (this.targetObject is Binding)
                    {
                        // This is the same lazily created single Binding as in the Setter branch.
                        if (this.provideValueBinding == null)
                        {
                            // so we return a Binding instead... c'mon wpf...
                            this.provideValueBinding = new Binding("Value");
                            this.provideValueBinding.Source = this;
                        }
                        return this.provideValueBinding;
                    }
                }
            }

            // This is returned whenever no Setter or Binding target applies.
            return this.value;
        }

        /// <summary>
        /// A binding to Value listens to this event for changes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged([CallerMemberName] string propertyName = "")
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged.Invoke(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
