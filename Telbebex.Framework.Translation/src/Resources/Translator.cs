/*
 * Looks up translated strings by key in an XML dictionary kept in the Resources folder beside the
 * application. Each call to the public GetString(string) reloads the file, rebuilds the shared
 * dict from scratch and then indexes it, so a change to Culture applies from the next lookup. The
 * walk reads only product blocks whose Product attribute is All or ProductName. Within them it
 * takes entries that carry a Key attribute and reads the text of the child whose Lang matches
 * Culture.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Xml;

namespace Telbebex.Framework.Translation.Resources
{
    public static class Translator
    {
        #region Constants

        /// <summary>
        /// Blocks whose Product value is exactly this string, or All, are read; all others are
        /// skipped.
        /// </summary>
        private const String ProductName = "Telbebex Delivery Pro";

        #endregion //Constants

        #region Fields

        private static IDictionary<String, String> dict;
        /// <summary>
        /// Built from the application base directory rather than the working directory, giving
        /// BaseDirectory\Resources\Dictionary.xml.
        /// </summary>
        private static String Dictionary =
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Dictionary.xml");

        private static String culture;

        #endregion //Fields

        #region Properties

        /// <summary>
        /// Compared verbatim with each Lang attribute; while it is null no entry matches, so every
        /// lookup returns an empty string.
        /// </summary>
        public static String Culture
        {
            get { return culture; }
            set { culture = value; }
        }

        #endregion //Properties

        #region Methods

        private static IDictionary<string, string> GetResourceDictionary()
        {
            // A new dictionary each time, so entries loaded under an earlier Culture do not
            // linger.
            dict = new Dictionary<string, string>();
            GetResource();
            return dict;
        }

        static void GetResource()
        {
            XmlNode root = GetRoot();
            // If the file was absent the root is null and walking it throws; the exception is
            // swallowed, leaving dict empty, or partly filled if the walk failed midway.
            try
            {
                GetChild(root);
            }
            catch
            {
            }
        }

        static void GetChild(XmlNode root)
        {
            Boolean isSet = false;
            foreach (XmlNode node in root.ChildNodes)
            {
                // Reset for each block so that one matching block does not mark the blocks after
                // it.
                isSet = false;
                if (node.Attributes == null) continue;
                foreach (XmlAttribute attr in node.Attributes)
                {
                    if (attr.Name != "Product") continue;
                    if (attr.Value == "All" || attr.Value == Translator.ProductName)
                    {
                        isSet = true;
                        break;
                    }
                }
                if (isSet)
                {
                    GetData(node);
                }
            }
        }

        static void GetData(XmlNode root)
        {
            foreach (XmlNode node in root.ChildNodes)
            {
                if (node.Name == "Languages") continue;
                if (node.Attributes == null) continue;
                foreach (XmlAttribute attr in node.Attributes)
                {
                    if (attr.Name == "Key")
                    {
                        string key = attr.Value;
                        string value = GetString(node);
                        // An entry with no text in the current culture is skipped, so looking it
                        // up returns empty rather than text in another language.
                        if (string.IsNullOrEmpty(value)) break;
                        // If several selected blocks define the same key, the later one in the
                        // document wins; Save under All followed by Save under the product gives
                        // the product's text.
                        if (!dict.ContainsKey(key))
                        {
                            dict.Add(new KeyValuePair<string, string>(key, value));
                        }
                        else
                        {
                            dict[key] = value;
                        }
                    }
                }
            }
        }

        static String GetString(XmlNode root)
        {
            foreach (XmlNode chNode in root.ChildNodes)
            {
                foreach (XmlNode node in chNode.ChildNodes)
                {
                    foreach (XmlAttribute attr in node.Attributes)
                    {
                        if (attr.Name == "Lang" && attr.Value == Translator.Culture)
                            return node.InnerText;
                    }
                }
            }
            return string.Empty;
        }

        static XmlElement GetRoot()
        {
            XmlDocument doc = LoadDocument();
            return doc.DocumentElement;
        }

        public static String GetString(string key)
        {
            string str = string.Empty;
            try
            {
                // A key absent from the rebuilt dictionary throws KeyNotFoundException, and str
                // stays empty.
                str = GetResourceDictionary()[key];
            }
            catch (KeyNotFoundException)
            {
                str.ToString();
            }
            return str;
        }

        static XmlDocument LoadDocument()
        {
            XmlDocument doc = new XmlDocument();
            // With no resolver, external DTDs and entities referenced by the file are not fetched.
            doc.XmlResolver = null;
            doc.PreserveWhitespace = false;
            try
            {
                // On FileNotFoundException the document stays empty, with a null DocumentElement,
                // which GetResource then absorbs.
                doc.Load(Dictionary);                
            }
            catch (FileNotFoundException exc)
            {
                exc.ToString();
            }
            return doc;
        }

        static String GetResourcePath()
        {
            return Path
                .GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        }
        #endregion //Methods
    }
}
