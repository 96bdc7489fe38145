/*
 * Loads translated UI strings into static hashtables and applies them to Windows Forms controls
 * and menus. Load first fills a store from Dictionary.xml entries whose Product is "All" or the
 * current product name and whose Lang matches the culture. It then adds only the missing keys from
 * a per-culture resx file. GetResource and ApplyResources load the current-culture store, and an
 * optional English fallback store, when they are null. Setting Culture clears the current store so
 * it reloads. Whether the English fallback is used comes from a config file under common
 * application data, which is rewritten with a default when the setting is missing or invalid.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

namespace Telbebex.Resources
{
	public class Dictionary
	{
		/// <summary>
		/// Name pattern for the per-culture resx file; {0} takes the two-letter language, so "de"
		/// gives Dictionary.de.xml, which is read with ResXResourceReader.
		/// </summary>
		private const string fileName = "Dictionary.{0}.xml";

		private const string ResourceFolder = "Resources";

		/// <summary>
		/// Current-culture store; null means not loaded, which makes GetResource and ApplyResources
		/// call Load again.
		/// </summary>
		private static Hashtable _resourceStore;

		/// <summary>
		/// English fallback store, loaded on demand only while the fallback flag is set.
		/// </summary>
		private static Hashtable _spareENResourceStore;

		private static CultureInfo _resourceCulture;

		/// <summary>
		/// When true, GetLocalizedText returns the key itself instead of any stored text.
		/// </summary>
		private static bool showResourceKeyMode;

		private static bool _useSpareENResourceStore;

		/// <summary>
		/// Marker compared against the upper-cased stored text to decide when the English text
		/// replaces it.
		/// </summary>
		private static string _strNotTranslated;

		private static string _ENTwoLetterISOLanguageName;

		private static string _productName;

		/// <summary>
		/// Overrides the folder StartupPath returns; null or empty falls back to the assembly's
		/// directory.
		/// </summary>
		private static string _resourcePath;

		public static CultureInfo Culture
		{
			get
			{
				return Dictionary._resourceCulture;
			}
			set
			{
				// Only the two-letter language is compared, ignoring case, so switching from en-US
				// to en-GB keeps the loaded store, while a real language change drops it so the
				// next lookup reloads.
				if (Operators.CompareString(Dictionary._resourceCulture.TwoLetterISOLanguageName.ToLower(), value.TwoLetterISOLanguageName.ToLower(), false) != 0)
				{
					Dictionary._resourceCulture = value;
					Dictionary._resourceStore = null;
				}
			}
		}

		public static string ResourcePath
		{
			set
			{
				Dictionary._resourcePath = value;
			}
		}

		public static string ProductName
		{
			get
			{
				return Dictionary._productName;
			}
			set
			{
				Dictionary._productName = value;
				// Only the flag is refreshed here; an English store that is already loaded stays
				// in memory.
				Dictionary._useSpareENResourceStore = Dictionary.GetUseEnglishDictionary();
			}
		}

		public static bool UseENresourceStore
		{
			get
			{
				return Dictionary._useSpareENResourceStore;
			}
			set
			{
				Dictionary._useSpareENResourceStore = value;
				// Loads the English store only the first time it is enabled, and Load's result
				// becomes the flag, so an empty English source turns the fallback off again.
				if (Dictionary._useSpareENResourceStore && Dictionary._spareENResourceStore == null)
				{
					Dictionary._useSpareENResourceStore = Dictionary.Load(Dictionary._ENTwoLetterISOLanguageName, ref Dictionary._spareENResourceStore);
				}
			}
		}

		/// <summary>
		/// Order matters: ProductName must be set before GetUseEnglishDictionary runs, because it
		/// picks the config path and format from it. Setting ProductName re-reads the setting.
		/// </summary>
		static Dictionary()
		{
			Dictionary.showResourceKeyMode = false;
			Dictionary._strNotTranslated = "NOT TRANSLATED";
			Dictionary._ENTwoLetterISOLanguageName = "en";
			Dictionary._productName = "WarehousePro";
			// The UI culture of the thread that runs the static constructor becomes the initial
			// culture.
			Dictionary._resourceCulture = Thread.CurrentThread.CurrentUICulture;
			Dictionary._useSpareENResourceStore = Dictionary.GetUseEnglishDictionary();
		}

		private static bool Load(string cultureName, ref Hashtable resourceStore)
		{
			// StartupPath honours ResourcePath, so the resx file and Dictionary.xml are both
			// looked up in a Resources subfolder of that path.
			string resourcesFolder = Path.Combine(Dictionary.StartupPath(), "Resources");
			string resxFile = Path.Combine(resourcesFolder, string.Format(fileName, cultureName));
			// The caller's store is replaced by a fresh table, so earlier contents are discarded
			// even when neither source yields anything.
			resourceStore = new Hashtable();
			Hashtable resxOnly = new Hashtable();
			checked
			{
				// XML texts are added first, so they take precedence over resx entries with the
				// same key.
				foreach (KeyValuePair<string, string> entry in Dictionary.LoadExternalDict(Dictionary._productName, cultureName))
				{
					if (resourceStore.ContainsKey(entry.Key))
					{
						resourceStore[entry.Key] = entry.Value;
					}
					else
					{
						resourceStore.Add(entry.Key, entry.Value);
					}
				}
				if ((string.IsNullOrEmpty(resxFile) ? false : File.Exists(resxFile)))
				{
					ResXResourceReader resXResourceReader = new ResXResourceReader(resxFile);
					IEnumerator enumerator = resXResourceReader.GetEnumerator();
					while (enumerator.MoveNext())
					{
						DictionaryEntry resxEntry = (DictionaryEntry)enumerator.Current;
						// Resx entries fill only keys the XML lacked: if the XML has Form1.Text
						// and the resx has Form1.Text and Form1.Image, only Form1.Image comes from
						// the resx. Resx values may be non-strings such as images.
						if (!resourceStore.ContainsKey(resxEntry.Key))
						{
							resourceStore.Add(resxEntry.Key, resxEntry.Value);
							resxOnly.Add(resxEntry.Key, resxEntry.Value);
						}
					}
					resXResourceReader.Close();
				}
			}
			// True when either source produced at least one entry; ApplyResources uses false to
			// skip localization, and UseENresourceStore uses it to disable the fallback.
			return (resourceStore.Count <= 0 ? false : true);
		}

		/// <summary>
		/// Replaces Difference.txt in the Resources folder with one line per entry, key and value
		/// separated by two spaces; an empty table leaves no file at all.
		/// </summary>
		private static void SaveDifference(Hashtable resourceStore)
		{
			string resourcesFolder = Path.Combine(Dictionary.StartupPath(), "Resources");
			string differenceFile = Path.Combine(resourcesFolder, "Difference.txt");
			if (File.Exists(differenceFile))
			{
				File.Delete(differenceFile);
			}
			if (resourceStore.Count > 0)
			{
				StreamWriter streamWriter = new StreamWriter(differenceFile, true);
				try
				{
					IEnumerator enumerator = resourceStore.Keys.GetEnumerator();
					while (enumerator.MoveNext())
					{
						string key = Conversions.ToString(enumerator.Current);
						streamWriter.WriteLine(string.Concat(key, "  ", resourceStore[key].ToString()));
					}
					streamWriter.Flush();
					streamWriter.Close();
				}
				finally
				{
					if (streamWriter != null)
					{
						streamWriter.Dispose();
					}
				}
			}
		}

		private static string GetToolTipName(ToolTip tt)
		{
			return tt.Tag.ToString();
		}

		/// <summary>
		/// Walks each Dictionary node whose Product attribute is "All" or equals productName
		/// (case-sensitive), and for each Data node takes the first child of Values whose Lang
		/// matches culture. Data nodes with no Key or no matching language are skipped.
		/// </summary>
		private static Dictionary<string, string> LoadExternalDict(string productName, string culture)
		{
			Dictionary<string, string> texts = new Dictionary<string, string>();
			checked
			{
				XmlDocument xmlDocument = Dictionary.LoadResourcesXmlFile();
				if (xmlDocument == null)
				{
					return texts;
				}
				IEnumerator enumerator = xmlDocument.SelectNodes("/TranslationDictionaries/Dictionary").GetEnumerator();
				while (enumerator.MoveNext())
				{
					XmlNode dictionaryNode = (XmlNode)enumerator.Current;
					if (dictionaryNode.Attributes.GetNamedItem("Product") != null && (Operators.CompareString(dictionaryNode.Attributes.GetNamedItem("Product").Value, "All", false) == 0 || Operators.CompareString(dictionaryNode.Attributes.GetNamedItem("Product").Value, productName, false) == 0))
					{
						XmlNodeList dataNodes = dictionaryNode.SelectNodes("Data");
						IEnumerator dataEnumerator = dataNodes.GetEnumerator();
						while (dataEnumerator.MoveNext())
						{
							XmlNode dataNode = (XmlNode)dataEnumerator.Current;
							string key = (dataNode.Attributes["Key"] == null ? null : dataNode.Attributes["Key"].Value);
							XmlNode languageValue = null;
							if (!(dataNode.SelectSingleNode("Values") == null))
							{
								IEnumerator valueNodes = dataNode.SelectSingleNode("Values").GetEnumerator();
								while (valueNodes.MoveNext())
								{
									XmlNode valueNode = (XmlNode)valueNodes.Current;
									// Both sides are lower-cased, so Lang="DE" matches culture
									// "de".
									if ((!(valueNode.Attributes["Lang"] == null) && Operators.CompareString(valueNode.Attributes["Lang"].Value.ToLowerInvariant(), culture.ToLowerInvariant(), false) == 0 ? true : false))
									{
										languageValue = valueNode;
										break;
									}
								}
							}
							if ((languageValue == null || key == null ? false : true))
							{
								if (texts.ContainsKey(key))
								{
									// When the same key occurs in several matching Dictionary
									// nodes, the later one in document order wins.
									texts[key] = languageValue.InnerText;
								}
								else
								{
									texts.Add(key, languageValue.InnerText);
								}
							}
						}
					}
				}
				return texts;
			}
		}

		/// <summary>
		/// Returns null when Dictionary.xml is absent, which LoadExternalDict treats as no entries.
		/// </summary>
		private static XmlDocument LoadResourcesXmlFile()
		{
			XmlDocument xmlDocument = new XmlDocument();
			// With no resolver, external DTDs or entities referenced by the file are not fetched.
			xmlDocument.XmlResolver = null;
			string dictionaryFile = Path.Combine(Path.Combine(Dictionary.StartupPath(), "Resources"), "Dictionary.xml");
			if (!File.Exists(dictionaryFile))
			{
				return null;
			}
			xmlDocument.Load(dictionaryFile);
			return xmlDocument;
		}

		/// <summary>
		/// Folder, file name and XML layout all depend on whether ProductName equals the one
		/// product name the code checks for. For that product the flag is the inner text of
		/// /Settings/&lt;name&gt;; for others it is the value attribute of an appSettings add
		/// element. A missing file or any exception yields true.
		/// </summary>
		private static bool GetUseEnglishDictionary()
		{
			bool useEnglish;
			string settingName = "UseSpareEnglishDictionary";
			string defaultValue = "True";
			string configFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), string.Concat("Telbebex\\", (Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) == 0 ? "Archi Pro" : "Warehouse Pro")));
			string configFile = Path.Combine(configFolder, (Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) == 0 ? "Telbebex Archi Pro.config" : "App.config"));
			try
			{
				if (File.Exists(configFile))
				{
					XmlDocument xmlDocument = new XmlDocument();
					xmlDocument.XmlResolver = null;
					xmlDocument.Load(configFile);
					XmlElement setting = (Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) == 0 ? (XmlElement)xmlDocument.DocumentElement.SelectSingleNode(string.Concat("/Settings/", settingName)) : (XmlElement)xmlDocument.DocumentElement.SelectSingleNode(string.Concat("/configuration/appSettings/add[@key='", settingName, "']")));
					// For the checked product this always yields an empty string, so the
					// inner-text branch below is its only source.
					string value = (setting == null || !setting.HasAttribute("value") || Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) == 0 ? "" : setting.Attributes.GetNamedItem("value").Value);
					if (Operators.CompareString(value, "", false) == 0)
					{
						// Only the checked product reads inner text; for others, an absent or
						// empty value attribute leads straight to writing the default.
						value = (!(setting == null || Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) != 0) ? setting.InnerText : "");
						if (Operators.CompareString(value, "", false) == 0)
						{
							Dictionary.SetUseEnglishDictionaryKey(ref xmlDocument, ref setting, settingName, defaultValue, configFile);
							value = defaultValue;
						}
					}
					if (Operators.CompareString(value.ToLowerInvariant(), "true", false) == 0)
					{
						useEnglish = true;
						return useEnglish;
					}
					else if (Operators.CompareString(value.ToLowerInvariant(), "false", false) == 0)
					{
						useEnglish = false;
						return useEnglish;
					}
					else
					{
						// Text other than true or false, such as "yes", is replaced in the file by
						// True and treated as true.
						Dictionary.SetUseEnglishDictionaryKey(ref xmlDocument, ref setting, settingName, defaultValue, configFile);
						useEnglish = true;
						return useEnglish;
					}
				}
				else
				{
					useEnglish = true;
				}
			}
			catch (Exception exception)
			{
				// Visual Basic runtime error bookkeeping; the flag defaults to on whatever went
				// wrong.
				ProjectData.SetProjectError(exception);
				useEnglish = true;
				ProjectData.ClearProjectError();
			}
			return useEnglish;
		}

		/// <summary>
		/// Creates the setting node if missing, named after the key for the checked product and
		/// "add" otherwise. It writes the default as inner text or as key and value attributes. A
		/// new node goes under /Settings or /configuration/appSettings, and appSettings is created
		/// if absent. The whole document is then saved to the config file.
		/// </summary>
		private static void SetUseEnglishDictionaryKey(ref XmlDocument xd, ref XmlElement Node, string key, string defaultValue, string configFileName)
		{
			checked
			{
				bool nodeExists = !(Node == null);
				if (!nodeExists)
				{
					Node = xd.CreateElement(Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) == 0 ? key : "add");
				}
				if (Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) == 0)
				{
					Node.InnerText = defaultValue;
				}
				else
				{
					Node.SetAttribute("key", key);
					Node.SetAttribute("value", defaultValue);
				}
				if (!nodeExists)
				{
					XmlNode xmlNode = xd.DocumentElement.SelectSingleNode(Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) == 0 ? "/Settings" : "/configuration/appSettings");
					if (xmlNode == null)
					{
						if (Operators.CompareString(Dictionary.ProductName, "ArchiPro", false) != 0)
						{
							xmlNode = xd.DocumentElement.SelectSingleNode("/configuration");
							xmlNode.AppendChild(xd.CreateElement("appSettings"));
							xmlNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings");
							xmlNode.AppendChild(Node);
						}
					}
					else
					{
						xmlNode.AppendChild(Node);
					}
				}
				xd.Save(configFileName);
			}
		}

		/// <summary>
		/// A missing key gives an empty name; a 40-character translation keeps only its first 31
		/// characters.
		/// </summary>
		public static string GetWorksheetName(string name)
		{
			string resource = Dictionary.GetResource(name);
			if (resource.Length > 31)
			{
				resource = resource.Substring(0, 31);
			}
			return resource;
		}

		/// <summary>
		/// Returns an empty string when the current store lacks the key; a key present only in the
		/// English store is not found.
		/// </summary>
		public static string GetResource(string resourceName)
		{
			string text;
			text = string.Empty;
			try
			{
				if ((!Dictionary._useSpareENResourceStore ? false : Dictionary._spareENResourceStore == null))
				{
					Dictionary.Load(Dictionary._ENTwoLetterISOLanguageName, ref Dictionary._spareENResourceStore);
				}
				if (Dictionary._resourceStore == null)
				{
					Dictionary.Load(Dictionary._resourceCulture.TwoLetterISOLanguageName, ref Dictionary._resourceStore);
				}
				if (Dictionary._resourceStore.ContainsKey(resourceName))
				{
					text = Dictionary.GetLocalizedText(resourceName);
				}
			}
			finally
			{
			}
			return text;
		}

		/// <summary>
		/// Loads the given culture's language into the shared store field, then nulls that field so
		/// the next plain lookup reloads the current culture; every call re-reads the files.
		/// </summary>
		public static string GetResource(string resourceName, CultureInfo culture)
		{
			string text;
			text = string.Empty;
			try
			{
				if ((!Dictionary._useSpareENResourceStore ? false : Dictionary._spareENResourceStore == null))
				{
					Dictionary.Load(Dictionary._ENTwoLetterISOLanguageName, ref Dictionary._spareENResourceStore);
				}
				Dictionary.Load(culture.TwoLetterISOLanguageName, ref Dictionary._resourceStore);
				if (Dictionary._resourceStore.ContainsKey(resourceName))
				{
					text = Dictionary.GetLocalizedText(resourceName);
				}
				Dictionary._resourceStore = null;
			}
			finally
			{
			}
			return text;
		}

		/// <summary>
		/// A missing key gives an empty format string and so an empty result.
		/// </summary>
		public static string GetResource(string resourceName, params object[] args)
		{
			return string.Format(Dictionary.GetResource(resourceName), args);
		}

		public static void ApplyResources(Form f)
		{
			// The tooltip is found first so controls whose text is translated can also get
			// translated tooltips.
			ToolTip formToolTip = Dictionary.GetFormToolTip(f.GetType(), ref f);
			if ((!Dictionary._useSpareENResourceStore ? false : Dictionary._spareENResourceStore == null))
			{
				Dictionary.Load(Dictionary._ENTwoLetterISOLanguageName, ref Dictionary._spareENResourceStore);
			}
			if ((Dictionary._resourceStore == null) && !Dictionary.Load(Dictionary._resourceCulture.TwoLetterISOLanguageName, ref Dictionary._resourceStore))
			{
				// If the store is unloaded and Load finds nothing, the form is left untouched.
				return;
			}
			Dictionary.LocalizeControlCollection(formToolTip, f);
		}

		/// <summary>
		/// Reads the private "components" field of designer-built forms and returns its first
		/// ToolTip. If the field is absent, null, empty or holds no ToolTip, it retries with the
		/// base type, so a tooltip declared on a base form is found. It returns null once no base
		/// type is left.
		/// </summary>
		private static ToolTip GetFormToolTip(Type t, ref Form f)
		{
			FieldInfo field = t.GetField("components", BindingFlags.Instance | BindingFlags.NonPublic);
			IContainer value = null;
			if ((field == null ? false : field.GetValue(f) != null))
			{
				value = field.GetValue(f) as IContainer;
			}
			if (value != null)
			{
				if ((value.Components == null ? false : value.Components.Count > 0))
				{
					IEnumerator enumerator = value.Components.GetEnumerator();
					while (enumerator.MoveNext())
					{
						Component current = (Component)enumerator.Current;
						if (current is ToolTip)
						{
							return (ToolTip)current;
						}
					}
					if (t.BaseType != null)
					{
						return Dictionary.GetFormToolTip(t.BaseType, ref f);
					}
				}
				else if (t.BaseType != null)
				{
					return Dictionary.GetFormToolTip(t.BaseType, ref f);
				}
			}
			else if (t.BaseType != null)
			{
				return Dictionary.GetFormToolTip(t.BaseType, ref f);
			}
			return null;
		}

		/// <summary>
		/// Applies "&lt;Name&gt;.Text" to parent and each child, recursing into panels, group
		/// boxes, tab controls and pages, table layouts and split containers, and walking a form's
		/// main menu.
		/// </summary>
		private static void LocalizeControlCollection(ToolTip formToolTip, Control parent)
		{
			string toolTipKey;
			if (Dictionary._resourceStore.Contains(string.Concat(parent.Name, ".Text")))
			{
				parent.Text = Dictionary.GetLocalizedText(string.Concat(parent.Name, ".Text"));
			}
			if (parent is Form)
			{
				Form form = (Form)parent;
				if (form.Menu != null)
				{
					Dictionary.LocalizeMenuCollection(form.Menu.MenuItems);
				}
			}
			IEnumerator enumerator = parent.Controls.GetEnumerator();
			while (enumerator.MoveNext())
			{
				Control current = (Control)enumerator.Current;
				if (current is Panel)
				{
					Dictionary.LocalizeControlCollection(formToolTip, current);
				}
				else if (current is GroupBox)
				{
					Dictionary.LocalizeControlCollection(formToolTip, current);
				}
				else if (current is TabControl)
				{
					Dictionary.LocalizeControlCollection(formToolTip, current);
				}
				else if (current is TabPage)
				{
					Dictionary.LocalizeControlCollection(formToolTip, current);
				}
				else if (current is TableLayoutPanel)
				{
					Dictionary.LocalizeControlCollection(formToolTip, current);
				}
				else if (current is SplitContainer)
				{
					Dictionary.LocalizeControlCollection(formToolTip, current);
				}
				else if (current is PictureBox)
				{
					PictureBox pictureBox = (PictureBox)current;
					if (Dictionary._resourceStore.Contains(string.Concat(current.Name, ".Image")))
					{
						// The stored value is cast to Image, so this entry is expected to come
						// from the resx file.
						pictureBox.Image = (Image)Dictionary._resourceStore[string.Concat(current.Name, ".Image")];
					}
				}
				// A child's tooltip is set only when its text key exists. The tooltip key is
				// prefixed with the form name, as in MainForm.btnOk.ToolTip, and an absent key
				// clears the tooltip.
				if (Dictionary._resourceStore.Contains(string.Concat(current.Name, ".Text")))
				{
					current.Text = Dictionary.GetLocalizedText(string.Concat(current.Name, ".Text"));
					if (formToolTip != null)
					{
						toolTipKey = string.Concat(current.FindForm().Name, ".", current.Name, ".ToolTip");
						if (Dictionary._resourceStore.Contains(toolTipKey))
						{
							formToolTip.SetToolTip(current, Dictionary.GetLocalizedText(toolTipKey));
						}
						else
						{
							formToolTip.SetToolTip(current, string.Empty);
						}
					}
				}
			}
		}

		/// <summary>
		/// The key must exist in the current store. Example: German text "not translated" with
		/// English "Save" returns "Save" while the fallback is on.
		/// </summary>
		private static string GetLocalizedText(string resourceKey)
		{
			if (Dictionary.showResourceKeyMode)
			{
				return resourceKey;
			}
			string text = Dictionary._resourceStore[resourceKey].ToString();
			if ((!Dictionary._useSpareENResourceStore ? false : (Operators.CompareString(text.ToUpperInvariant(), Dictionary._strNotTranslated, false) != 0 ? false : Dictionary._spareENResourceStore.ContainsKey(resourceKey))))
			{
				text = Dictionary._spareENResourceStore[resourceKey].ToString();
			}
			return text;
		}

		private static void LocalizeMenuCollection(Menu.MenuItemCollection menus)
		{
			IEnumerator enumerator = menus.GetEnumerator();
			while (enumerator.MoveNext())
			{
				MenuItem current = (MenuItem)enumerator.Current;
				if (Dictionary._resourceStore.Contains(string.Concat(current.Name, ".Text")))
				{
					current.Text = Dictionary.GetLocalizedText(string.Concat(current.Name, ".Text"));
				}
				// Recurses into submenus whether or not the item itself was translated.
				Dictionary.LocalizeMenuCollection(current.MenuItems);
			}
		}

		/// <summary>
		/// Returns ResourcePath when set, else the directory that holds this assembly.
		/// </summary>
		private static string StartupPath()
		{
			if (!string.IsNullOrEmpty(Dictionary._resourcePath))
			{
				return Dictionary._resourcePath;
			}
			return Path.GetDirectoryName(typeof(Dictionary).Assembly.Location);
		}
	}
}
