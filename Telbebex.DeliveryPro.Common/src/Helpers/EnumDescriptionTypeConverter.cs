/*
 * Converts enum values to display text by reading the DescriptionAttribute on the value's field
 * and passing its text through Translator.GetString. Conversions to any type other than string go
 * to the EnumConverter base.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using Telbebex.Framework.Translation.Resources;

namespace Telbebex.DeliveryPro.Common.Helpers
{
    public class EnumDescriptionTypeConverter : EnumConverter
    {
        public EnumDescriptionTypeConverter(Type type)
            : base(type)
        {
        }

        public override object ConvertTo(
            ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string))
            {
                if (value != null)
                {
                    var fi = value.GetType().GetField(value.ToString());
                    if (fi != null)
                    {
                        var attributes =
                            (DescriptionAttribute[])fi.GetCustomAttributes(typeof(DescriptionAttribute), false);
                        // When there is no attribute or the translation comes back empty, the
                        // field name from ToString() is returned. A null value, or one whose name
                        // matches no field, yields an empty string.
                        if (attributes.Length == 0 || string.IsNullOrEmpty(Translator.GetString(attributes[0].Description)))
                        {
                            return value.ToString();
                        }
                        return Translator.GetString(attributes[0].Description);
                    }
                }

                return string.Empty;
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
}
