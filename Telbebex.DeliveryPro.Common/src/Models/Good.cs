/*
 * A product line that a view can bind to, carrying codes, group, discount, tax data, ten PriceOut
 * values plus the chosen GoodPrice and an optional price list. Only Qtty raises PropertyChanged,
 * and its setter clamps the quantity into range. Two read-only flags are derived from GroupID and
 * IsReady. ReceiptItem and ReceiptLine copy their fields from it.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace Telbebex.DeliveryPro.Common.Models
{
    public class Good : IEntity, INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Setters other than Qtty never call this, so bound views are not told when those
        /// properties change.
        /// </summary>
        protected void OnPropertyChanged([CallerMemberName] string propName = "")
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propName));
        }

        public int Id { get; set; }
        public string Name { get; set; }
        public string Name2 { get; set; }
        private double qtty;
        public double Qtty
        {
            get { return qtty; }
            set
            {
                // Clamping examples: -2 becomes 1 (not 0), 150 becomes 99, and 0 or 2.5 are kept.
                // NaN fails both comparisons and is stored unchanged.
                if (value < 0)
                    qtty = 1;
                else if (value > 99)
                    qtty = 99;
                else
                    qtty = value;
                // Raised on every set, even when the stored value did not change.
                OnPropertyChanged("Qtty");
            }
        }
        /// <summary>
        /// True for exactly four GroupID values; any other group, including the default 0, gives
        /// false.
        /// </summary>
        public bool PrintLabel
        {
            get
            {
                if (GroupID == 3 || GroupID == 15 || GroupID == 35 || GroupID == 45)
                    return true;

                return false;
            }
        }

        public string Code { get; set; }

        public string Description { get; set; }
        public int GroupID { get; set; }
        public double Discount { get; set; }

        /// <summary>
        /// Not initialised here, so it is null until a caller assigns a list.
        /// </summary>
        public List<double> GoodPrices { get; set; }
        /// <summary>
        /// This is the price that ReceiptItem and ReceiptLine copy as their Price.
        /// </summary>
        public double GoodPrice { get; set; }
        public double PriceIn { get; set; }
        public double PriceOut1 { get; set; }
        public double PriceOut2 { get; set; }
        public double PriceOut3 { get; set; }
        public double PriceOut4 { get; set; }
        public double PriceOut5 { get; set; }
        public double PriceOut6 { get; set; }
        public double PriceOut7 { get; set; }
        public double PriceOut8 { get; set; }
        public double PriceOut9 { get; set; }
        public double PriceOut10 { get; set; }
        public double TotalPrice { get; set; }
        public int TaxGroup { get; set; }
        public double TaxPercent { get; set; }
        public string Recipe { get; set; }
        public string GoodAdds { get; set; }
        public int IsReady { get; set; }

        /// <summary>
        /// False only when IsReady is -1; 0, 1 and every other value give true.
        /// </summary>
        public bool IsReadyShowHide
        {
            get
            {
                if (this.IsReady == -1)
                    return false;

                return true;
            }
        }

    }
}
