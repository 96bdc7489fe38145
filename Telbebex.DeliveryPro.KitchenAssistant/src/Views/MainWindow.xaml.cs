/*
 * Applies the MahApps theme and accent stored in the configuration when the window opens, and
 * writes each change from the theme switch or color box back to the configuration before
 * restyling. Both values live in fields so each handler can change one and reapply the pair.
 */
using System.Windows;
using System.Windows.Controls;
using MahApps.Metro;
using MahApps.Metro.Controls;
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.KitchenAssistant.ViewModels;

namespace Telbebex.DeliveryPro.KitchenAssistant.Views
{
    public partial class MainWindow : MetroWindow
    {
        private string theme = "BaseLight";
        private string accent = "Blue";

        public MainWindow()
        {
            InitializeComponent();

            // Only null falls back to the defaults; an empty string is kept and passed to
            // ThemeManager.
            this.theme = ConfigurationManager.Instance.KitchenAssistantConfiguration.Theme ?? this.theme;
            this.accent = ConfigurationManager.Instance.KitchenAssistantConfiguration.Accent ?? this.accent;

            ThemeManager.ChangeAppStyle(this, ThemeManager.GetAccent(this.accent), ThemeManager.GetAppTheme(this.theme));

            // Any theme name other than "BaseLight" shows the switch as on.
            this.tsTheme.IsChecked = this.theme != "BaseLight";
            this.cbColors.Text = this.accent;
        }

        private void ToggleSwitch_Click(object sender, RoutedEventArgs e)
        {
            ToggleSwitch toggleSwitch = sender as ToggleSwitch;
            this.theme = toggleSwitch.IsChecked.Value ? "BaseDark" : "BaseLight";
            // Keeps the view models' shared dark flag in step with the switch.
            BaseViewModel.IsDarkTheme = toggleSwitch.IsChecked.Value;
            ConfigurationManager.Instance.KitchenAssistantConfiguration.Theme = this.theme;

            ThemeManager.ChangeAppStyle(this, ThemeManager.GetAccent(this.accent), ThemeManager.GetAppTheme(this.theme));
        }

        private void cbColors_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Takes the first newly selected item; a non-string item gives a null accent.
            this.accent = e.AddedItems[0] as string;
            ConfigurationManager.Instance.KitchenAssistantConfiguration.Accent = this.accent;

            ThemeManager.ChangeAppStyle(this, ThemeManager.GetAccent(this.accent), ThemeManager.GetAppTheme(this.theme));
        }
    }
}
