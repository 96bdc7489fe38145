using System.ComponentModel;
using System.IO;
using System.Reflection;
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.DataManagement;
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.Framework.Translation.Resources;

namespace Telbebex.Delivery.Tests
{
    public class SettingsTests
    {
        public enum Kind
        {
            [Description("strRevision")]
            Revision,
            Unnamed
        }

        [Fact]
        public void TheSettingsAreSavedWithTheConnectionEncryptedAndLoadedBack()
        {
            ConfigurationManager manager = ConfigurationManager.Instance;
            var saved = new Configuration { Server = "127.0.0.1", Username = "root", Password = "pa'ss", DatabaseName = "shop", Theme = "BaseDark", Accent = "Red" };
            manager.SaveConfiguration(manager.CryptConfiguration(saved));

            Assert.True(manager.HasConfigurationFile());
            string file = File.ReadAllText(Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), @"Telbebex\DeliveryPro", "DeliveryPro.config"));
            Assert.DoesNotContain("pa'ss", file);
            Assert.Contains("BaseDark", file);
            Configuration loaded = manager.Configuration;
            Assert.Equal("pa'ss", loaded.Password);
            Assert.Equal("shop", loaded.DatabaseName);
            Assert.True(manager.IsDarkTheme);
        }

        [Fact]
        public void WithoutAServerThereAreNoDatabases()
        {
            Assert.Empty(DatabaseManager.GetDatabases(new Configuration { Server = string.Empty }));
        }

        [Fact]
        public void AnEnumValueShowsAsTheTranslationOfItsDescription()
        {
            // The test host's base directory lacks the separator a program's ends with.
            typeof(Translator).GetField("Dictionary", BindingFlags.NonPublic | BindingFlags.Static)
                .SetValue(null, Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Resources", "Dictionary.xml"));
            Translator.Culture = "en";
            var converter = new EnumDescriptionTypeConverter(typeof(Kind));
            Assert.Equal("Stock-taking", converter.ConvertToString(Kind.Revision));
            Assert.Equal("Unnamed", converter.ConvertToString(Kind.Unnamed));
        }
    }
}
