/*
 * A one-way WPF binding converter that shows a value with two decimals followed by a currency
 * name. The currency comes from CurrentCurrency when one has been set. Otherwise it is read from
 * the Currencies row with ID 1 of a SQL Server database, using the server, user, password and
 * database name from the configuration.
 */
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.DataManagement;
using Telbebex.DeliveryPro.Common.Models;
using System;
using System.Data;
using System.Windows.Data;

namespace Telbebex.DeliveryPro.Common.Helpers
{
    [ValueConversion(typeof(object), typeof(string))]
    public class CurrencyConverter : IValueConverter
    {
        Currency currency;

        /// <summary>
        /// When no currency has been assigned, each read calls GetCurrentCurrency again, so each
        /// conversion runs a new database query.
        /// </summary>
        public Currency CurrentCurrency
        {
            get { return currency ?? GetCurrentCurrency(); }
            set { currency = value; }
        }

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The F2 format only applies to numeric values, so 12.5 with CurrencyName "EUR" gives
            // "12.50 EUR"; a string value is printed unchanged. The current thread culture, not
            // the culture argument, picks the decimal separator.
            return string.Format("{0:F2} {1}", value, CurrentCurrency.CurrencyName);
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Any failure, such as an unreachable server, a missing column or a non-int ID, returns a
        /// Currency with default fields; Convert then shows the amount followed by a space and no
        /// name.
        /// </summary>
        public Currency GetCurrentCurrency()
        {
            try
            {
                var currentFactory = new Database(ConfigurationManager.Instance.Configuration.Server, ConfigurationManager.Instance.Configuration.Username, ConfigurationManager.Instance.Configuration.Password, ConfigurationManager.Instance.Configuration.DatabaseName, DatabaseType.MSSqlServer);
                var getCurrenciesQuery = "SELECT * FROM Currencies WHERE ID = 1";
                var dt = currentFactory.ExecuteDataset(getCurrenciesQuery).Tables[0];

                var model = new Currency();
                // If no row matches, the empty model is returned as is; if several rows matched,
                // the last one would win.
                foreach (DataRow row in dt.Rows)
                {
                    model.CurrencyName = row["Currency"].ToString();
                    model.Id = (int)row["ID"];
                    model.Description = row["Description"].ToString();
                }
                return model;
            }
            catch
            {
                return new Currency();
            }
        }
    }
}
