using System.Windows;
using System.ComponentModel;

namespace Telbebex.Framework.Translation.Helpers
{
    /// <summary>
    /// Check that the current code is running in design time.
    /// </summary>
    public static class DesignTime
    {
        #region Methods

        /// <summary>
        /// Checks if the code is running in design time.
        /// </summary>
        /// <param name="element">Any WPF element or object.</param>
        /// <returns>If the code is running in a design time environment returns true, otherwise - false.</returns>
        public static bool IsInDesignMode(DependencyObject element)
        {

            // Also reports design mode when there is no running application or it is the plain
            // Application class rather than a derived one.
            return DesignerProperties.GetIsInDesignMode(element) || Application.Current == null || Application.Current.GetType() == typeof(Application);
        }

        #endregion //Methods
    }
}
