using System.IO;
using System.Reflection;

namespace Telbebex.DeliveryPro.Common.Helpers
{
    public static class Utilities
    {
        /// <summary>
        /// The text of a resource embedded in the named assembly.
        /// </summary>
        public static string GetEmbeddedResource(string assemblyName, string resourceName)
        {
            using (Stream stream = Assembly.Load(assemblyName).GetManifestResourceStream(resourceName))
            using (StreamReader reader = new StreamReader(stream))
            {
                return reader.ReadToEnd();
            }
        }
    }
}
