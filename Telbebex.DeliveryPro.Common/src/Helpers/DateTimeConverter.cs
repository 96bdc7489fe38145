/*
 * A one-way WPF converter that shows a DateTime as its short date string in the current thread
 * culture; a null or non-DateTime value makes the cast throw.
 */
using System;
using System.Windows.Data;

namespace Telbebex.DeliveryPro.Common.Helpers
{
    public class DateTimeConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return ((DateTime)value).ToShortDateString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
