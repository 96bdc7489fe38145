using System.Windows.Forms;

namespace Telbebex.Resources
{
	/// <summary>
	/// Base form of the localizable windows. The designers record the culture they were drawn in;
	/// the texts themselves come from Dictionary.ApplyResources.
	/// </summary>
	public class MILocalizableForm : Form
	{
		public enum SupportedCultures
		{
			None,
			bg_BG,
			Bulgarian = bg_BG,
			Bulgarian_Bulgaria = bg_BG,
			bg = bg_BG
		}

		public SupportedCultures Culture { get; set; }
	}
}
