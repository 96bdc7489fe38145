/*
 * Converts objects to and from XML strings with an XmlSerializer built for the type argument T.
 * Deserialization returns default(T) on any failure, while serialization lets exceptions propagate
 * and produces tab-indented XML.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Serialization
{
    public static class Serializer
    {
        #region Methods
        /// <summary>
        /// Deserialize（反序列化）
        /// </summary>
        public static T Deserialize<T>(string xml)
        {
            // Stays default(T), which is null for reference types, when parsing throws, so callers
            // cannot tell malformed XML from an empty result.
            T t = default(T);
            try
            {
                var xmlSerializer = new XmlSerializer(typeof(T));

                //将XML字符串转化为实体类
                var strReader = new StringReader(xml);
                t = (T)xmlSerializer.Deserialize(strReader);
                strReader.Close();
                return t;
            }
            catch (Exception)
            {
                return t;
            }
        }

        /// <summary>
        /// Serialization（序列化）
        /// </summary>
        public static string Serialize<T>(object obj)
        {
            var serialXml = string.Empty;
            var setting = new XmlWriterSettings();
            setting.Indent = true;
            setting.IndentChars = "\t";
            // Document conformance requires a single root element, which serializing one object
            // produces.
            setting.ConformanceLevel = ConformanceLevel.Document;

            // The serializer is built for T, not for obj's runtime type, so obj must be
            // serializable as T.
            var xmlSerializer = new XmlSerializer(typeof(T));
            var strWriter = new StringWriter();
            var xmlWriter = XmlWriter.Create(strWriter, setting);
            xmlSerializer.Serialize(xmlWriter, obj);
            serialXml = strWriter.ToString();
            xmlWriter.Close();
            strWriter.Close();
            return serialXml;
        }
        #endregion
    }
}
