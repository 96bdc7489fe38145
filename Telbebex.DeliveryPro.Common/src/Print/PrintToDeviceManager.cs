/*
 * Sends kitchen tickets, labels and fiscal receipts from delivery orders to a device driver
 * created at runtime from a registered ProgID and used through dynamic calls. The constructor
 * picks a device descriptor from the printer type, creates the driver, and loads its settings and
 * dictionary from the shared DeviceTestTool folder only when the driver version matches. Each
 * print method follows the same path: a private Init method turns the order into a Receipt, the
 * public method copies header fields into the driver's ScriptInfo, adds every item and one
 * payment, then calls ReceiptPrint. All print methods share the FP_Driver instance, so the
 * constructor must have succeeded for any of them to print.
 */
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.Enums;
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Print.Models;
using System;
using System.Linq;
using System.Text;
using Telbebex.Framework.Translation.Resources;
using System.IO;
using System.Reflection;
using System.Windows;
using Receipt = Telbebex.WarehousePro.Receipt;

namespace Telbebex.DeliveryPro.Common.Print
{
    /// <summary>
    /// Provides methods for communication with ECR.
    /// </summary>
    public class PrintToDeviceManager : IBasePrint
    {
        #region fields
        /// <summary>
        /// Created from a ProgID in the constructor; it stays null if that creation fails.
        /// </summary>
        private dynamic DeviceTypes;
        /// <summary>
        /// Dynamic handle to the device driver object, shared by every print method; it is null
        /// when construction failed before it was assigned.
        /// </summary>
        private dynamic FP_Driver;
        /// <summary>
        /// Compared against the first four characters of the driver's Version string, so a version
        /// such as "1.03.7" is accepted.
        /// </summary>
        private const string DeviceManagerVersion = "1.03";
        private const string DeviceManagerConfig = "DeviceTestTool.config";
        private const string DeviceManagerDictionary = "Dictionary_DTT.lng";
        /// <summary>
        /// Selects the settings section in the config file; it stays null when the printer type
        /// matches none of the three cases.
        /// </summary>
        private string DeviceDescriptor;
        /// <summary>
        /// Backing field for DeviceTestToolPath, filled lazily on first read.
        /// </summary>
        private string deviceTestToolPath;
        #endregion

        #region properties
        /// <summary>
        /// Gets a device serial number 
        /// </summary>
        public string DeviceSerialNumber
        {
            // This getter returns the fallback serial when FP_Driver is null or not connected.
            get
            {
                if (FP_Driver != null && FP_Driver.IsConnected)
                {
                    return FP_Driver.Serial;
                }
                else
                {
                    return "OO000000";
                }
            }
        }

        /// <summary>
        /// Gets a directory that contains the DeviceTestTool application.
        /// </summary>
        public string DeviceTestToolPath
        {
            // Builds the folder path under the common application data folder on first access and
            // creates it if missing, so later reads return the cached path without touching the
            // disk.
            get
            {
                if (string.IsNullOrEmpty(this.deviceTestToolPath))
                {
                    // The result is cached here, so the folder check below runs only once per
                    // instance.
                    this.deviceTestToolPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Telbebex\\Device Test Tool");
                    if (!Directory.Exists(this.deviceTestToolPath))
                    {
                        Directory.CreateDirectory(this.deviceTestToolPath);
                    }
                }

                return this.deviceTestToolPath;
            }
        }
        #endregion

        #region constructor
        /// <summary>
        /// Initializes a new instance of the Telbebex.DeliveryPro.Common.Print.PrintToDeviceManager class.
        /// </summary>
        public PrintToDeviceManager(PrinterTypesEnum printerType)
        {
            // Kitchen and label printers share the same descriptor prefix and differ only by
            // suffix, so each reads its own section of the same config file.
            switch (printerType)
            {
                case PrinterTypesEnum.KitchenPrinter:
                    this.DeviceDescriptor = "Kitchen_Printer_00";
                    break;

                case PrinterTypesEnum.LabelPrinter:
                    this.DeviceDescriptor = "Kitchen_Printer_01";
                    break;

                case PrinterTypesEnum.FiscalPrinter:
                    this.DeviceDescriptor = "Fiscal_Printer_00";
                    break;
            }

            // A failure here shows the full exception text to the user and logs it instead of
            // throwing, so the object is still constructed and the print methods must cope with a
            // null FP_Driver.
            try
            {
                // If the ProgID is not registered, GetTypeFromProgID returns null and
                // CreateInstance throws, which lands in the catch below.
                this.DeviceTypes = Activator.CreateInstance(Type.GetTypeFromProgID("DeviceManager.eDeviceTypes"));
                this.FP_Driver = Activator.CreateInstance(Type.GetTypeFromProgID("DeviceManager.FPMain"));

                // Substring(0, 4) throws when the version string is shorter than four characters;
                // that exception is also caught below.
                if (FP_Driver.Version.Substring(0, 4) == DeviceManagerVersion)
                {
                    // Settings are loaded only on a version match; on a mismatch FP_Driver stays
                    // non-null but unconfigured, and the print methods still use it.
                    this.FP_Driver.LoadSettings(Path.Combine(this.DeviceTestToolPath, DeviceManagerConfig), this.DeviceDescriptor);
                    this.FP_Driver.ResourceManager.DictionaryFile = Path.Combine(this.DeviceTestToolPath, DeviceManagerDictionary);
                    this.FP_Driver.ParentAppPath = this.DeviceTestToolPath;
                    // The constructor turns port monitoring off; PrintFiscalBon turns it back on
                    // for fiscal receipts.
                    this.FP_Driver.PortMonitor = false;
                    this.FP_Driver.NoErrorsHandling = true;
                }
                else
                {
                    MessageBox.Show(Translator.GetString("strInvalidDeviceManager"), Translator.GetString("warningDialogTitle"));
                }
            }
            catch (Exception error)
            {
                MessageBox.Show(error.ToString(), Translator.GetString("warningDialogTitle"));
                ErrorLogger.Instance.Write(error, Assembly.GetExecutingAssembly());
            }
        }
        #endregion

        #region methods

        /// <summary>
        /// Determine whether device has FPKKMTool driver.
        /// </summary>
        private bool IsKKMToolDriver() => FP_Driver.Device.Driver == "FPKKMTool";

        /// <summary>
        /// Determine whether device has FPMercuryMSK driver.
        /// </summary>
        private bool IsMerckuryDriver() => FP_Driver.Device.Driver == "FPMercuryMSK";

        /// <summary>
        /// Determine whether device has FPPrintServer driver.
        /// </summary>
        private bool IsPrintServerDriver() => FP_Driver.Device.Driver == "FPPrintServer";

        /// <summary>
        /// Creates a Receipt from an order.
        /// </summary>
        private Receipt InitKitchenReceipt(Order currentOrder, User user, Common.Models.Object currentObject)
        {
            // Builds the kitchen ticket data from the order; the shop object's name is used both
            // as owner and as location.
            Receipt receipt = new Receipt();

            // Address2 wins when it is non-empty, so Address "Main St 1" with Address2 "Flat 4"
            // yields "Flat 4". The two phone numbers are always joined, so an empty second number
            // gives "0888 / ".
            ReceiptPartner receiptPartner = new ReceiptPartner()
            {
                Name = currentOrder.Partner.Name,
                City = currentOrder.Partner.City,
                Address = string.IsNullOrEmpty(currentOrder.Partner.Address2) ? currentOrder.Partner.Address : currentOrder.Partner.Address2,
                Phone = currentOrder.Partner.PhoneNumber + " / " + currentOrder.Partner.PhoneNumber2
            };

            ReceiptOwner receiptOwner = new ReceiptOwner() { Name = currentObject.Name };
            ReceiptOperator receiptOperator = new ReceiptOperator() { Name = user.Name };
            ReceiptLocation receiptLocation = new ReceiptLocation() { Name = currentObject.Name };

            // Adds one receipt line per good in the order, in the order's sequence.
            foreach (var item in currentOrder.Goods)
            {
                ReceiptItem receiptItem = new ReceiptItem(item);
                receipt.Items.Add(receiptItem);
            }

            receipt.TotalSum = currentOrder.TotalPrice;
            receipt.Partner = receiptPartner;
            receipt.ReceiptOperator = receiptOperator;
            receipt.Payment = new ReceiptPayment();
            receipt.Location = receiptLocation;
            receipt.Owner = receiptOwner;
            receipt.ReceiptType = (int)ReceiptTypes.KitchenReceipt;
            return receipt;
        }

        /// <summary>
        /// Creates a Label from an order and selected good.
        /// </summary>
        private Receipt InitLabel(Order currentOrder, Good good)
        {
            // A label carries a single good and the partner data only; no owner, operator,
            // location or total is set.
            Receipt receipt = new Receipt();

            // Unlike the receipt builders, both addresses and both phones are kept separately,
            // because PrintLabel sends them to different ScriptInfo fields.
            ReceiptPartner receiptPartner = new ReceiptPartner()
            {
                Name = currentOrder.Partner.Name,
                Address = currentOrder.Partner.Address,
                Phone = currentOrder.Partner.PhoneNumber,
                Address2 = currentOrder.Partner.Address2,
                Phone2 = currentOrder.Partner.PhoneNumber2
            };

            ReceiptItem receiptItem = new ReceiptItem(good);
            receipt.Items.Add(receiptItem);
            receipt.Partner = receiptPartner;
            receipt.Payment = new ReceiptPayment();
            receipt.ReceiptType = (int)ReceiptTypes.Label;

            return receipt;
        }

        /// <summary>
        /// Creates a Receipt from an order.
        /// </summary>
        private Receipt InitFiscalReceipt(Order currentOrder, User user, Common.Models.Object currentObject)
        {
            // Same mapping as InitKitchenReceipt, plus the partner e-mail; the receipt type marks
            // it as fiscal.
            Receipt receipt = new Receipt();

            ReceiptPartner receiptPartner = new ReceiptPartner()
            {
                Name = currentOrder.Partner.Name,
                City = currentOrder.Partner.City,
                Address = string.IsNullOrEmpty(currentOrder.Partner.Address2) ? currentOrder.Partner.Address : currentOrder.Partner.Address2,
                Phone = currentOrder.Partner.PhoneNumber + " / " + currentOrder.Partner.PhoneNumber2,
                EMail = currentOrder.Partner.eMail
            };

            ReceiptOwner receiptOwner = new ReceiptOwner() { Name = currentObject.Name };
            ReceiptOperator receiptOperator = new ReceiptOperator() { Name = user.Name };
            ReceiptLocation receiptLocation = new ReceiptLocation() { Name = currentObject.Name };

            foreach (var item in currentOrder.Goods)
            {
                ReceiptItem receiptItem = new ReceiptItem(item);
                receipt.Items.Add(receiptItem);
            }

            receipt.ReceiptOperator = receiptOperator;
            receipt.Partner = receiptPartner;
            receipt.Payment = new ReceiptPayment();
            receipt.Location = receiptLocation;
            receipt.Owner = receiptOwner;
            receipt.ReceiptType = (int)ReceiptTypes.FiscalReceipt;
            receipt.TotalSum = currentOrder.TotalPrice;
            return receipt;
        }

        /// <summary>
        /// Prints kitchen bon using ECR.
        /// </summary>
        public bool PrintKitchenReceipt(Order newOrder, User currentUser, Common.Models.Object activeDeliveryObject)
        {
            // Returns true only when the driver is connected and ReceiptPrint returns a positive
            // result; a missing or disconnected driver and any exception all yield false.
            try
            {
                if (FP_Driver != null && FP_Driver.IsConnected)
                {
                    Receipt receipt = InitKitchenReceipt(newOrder, currentUser, activeDeliveryObject);

                    // Header fields must be set on ScriptInfo before the items are added and the
                    // receipt is printed.
                    FP_Driver.ScriptInfo.Object = receipt.Owner.Name;
                    FP_Driver.ScriptInfo.Operator = receipt.ReceiptOperator.Name;
                    FP_Driver.ScriptInfo.Partner = receipt.Partner.Name;
                    FP_Driver.ScriptInfo.PartnerAddress = receipt.Partner.Address;
                    FP_Driver.ScriptInfo.PartnerCity = receipt.Partner.City;
                    FP_Driver.ScriptInfo.PartnerPhone = receipt.Partner.Phone;
                    FP_Driver.ScriptInfo.FreeText = newOrder.OrderNote;
                    FP_Driver.ScriptInfo.DeliveryDate = newOrder.OrderTime;
                    FP_Driver.ScriptInfo.Document = newOrder.Acct;

                    foreach (var item in receipt.Items)
                    {
                        // Item code and tax percent are passed as "" and 0 here; only the fiscal
                        // path sends item.Code and item.TaxPercent.
                        FP_Driver.ReceiptAddItem("", item.Name, item.Price, item.Quantity, 1, 0, item.Description, 0);
                    }

                    bool changeForCash = false;
                    FP_Driver.ReceiptAddPayment(receipt.Payment.Cash, 0, false);

                    // The result is tested against zero, so any positive value from the driver
                    // counts as success.
                    var result = FP_Driver.ReceiptPrint(true, false, false, 0, changeForCash);
                    return result > 0 && !changeForCash;
                }

                return false;
            }
            catch (Exception error)
            {
                ErrorLogger.Instance.Write(error, Assembly.GetExecutingAssembly());
            }

            return false;
        }

        /// <summary>
        /// Prints fiscal bon using ECR.
        /// </summary>
        public ECRData PrintFiscalBon(Order newOrder, User currentUser, Common.Models.Object activeDeliveryObject, string uniqueSaleNumber)
        {
            // Created before the try so that every exit, including a disconnected driver or an
            // exception, returns an ECRData; in those cases it keeps its default values.
            ECRData ecrData = new ECRData();

            try
            {
                if (FP_Driver == null || !FP_Driver.IsConnected)
                {
                    return ecrData;
                }
                else
                {
                    double result = 0;

                    Receipt receipt = InitFiscalReceipt(newOrder, currentUser, activeDeliveryObject);
                    // Sales receipt by products
                    FP_Driver.PortMonitor = true;
                    // PortMonitor is enabled here for the fiscal receipt and stays enabled on the
                    // shared driver afterwards.
                    FP_Driver.NoErrorsHandling = true;

                    FP_Driver.ScriptInfo.Object = receipt.Owner.Name;
                    FP_Driver.ScriptInfo.Operator = receipt.ReceiptOperator.Name;
                    FP_Driver.ScriptInfo.Partner = receipt.Partner.Name;
                    FP_Driver.ScriptInfo.PartnerAddress = receipt.Partner.Address;
                    FP_Driver.ScriptInfo.PartnerCity = receipt.Partner.City;
                    FP_Driver.ScriptInfo.PartnerPhone = receipt.Partner.Phone;
                    FP_Driver.ScriptInfo.FreeText = newOrder.OrderNote;
                    FP_Driver.ScriptInfo.DeliveryDate = newOrder.OrderTime;
                    FP_Driver.ScriptInfo.Document = newOrder.Acct;
                    FP_Driver.ScriptInfo.Object = receipt.Owner.Name;
                    FP_Driver.ScriptInfo.Operator = receipt.ReceiptOperator.Name;
                    // The unique sale number goes to the driver only for the Georgia
                    // configuration, but it is still stored in ecrData.Description for every
                    // country.
                    if (ConfigurationManager.Instance.Configuration.Country == Country.Georgia)
                    {
                        FP_Driver.ScriptInfo.UniqueSaleNumber = uniqueSaleNumber;
                    }

                    // Starts a new receipt on the driver before any item is added.
                    FP_Driver.ReceiptNew();

                    foreach (var item in receipt.Items)
                    {
                        // Passes each item's code and tax percent, which the kitchen and label
                        // paths send as "" and 0.
                        FP_Driver.ReceiptAddItem(item.Code, item.Name, item.Price, item.Quantity, 1, item.TaxPercent, item.Description, 0);
                    }

                    bool changeForCash = false;
                    // The payment method argument is 2 here, while the kitchen and label paths
                    // pass 0.
                    FP_Driver.ReceiptAddPayment(receipt.Payment.Cash, 2, false);
                    result = FP_Driver.ReceiptPrint(false, false, false, 0, changeForCash);

                    // ReceiptID, ReceiptDate and ECRID are read from the driver after printing, so
                    // they describe the receipt just printed even when the result is not positive.
                    ecrData.IsPrintSuccessful = result > 0 && !changeForCash;
                    ecrData.ReceiptID = FP_Driver.ReceiptID;
                    ecrData.ReceiptDate = FP_Driver.ReceiptDate;
                    ecrData.ECRID = FP_Driver.ECRID;
                    ecrData.Description = uniqueSaleNumber;
                    ecrData.ReceiptType = ReceiptTypes.FiscalReceipt;

                    return ecrData;
                }
            }
            catch (Exception error)
            {
                // Failures are only logged here, with no message box, and the returned ecrData
                // keeps whatever fields were set before the exception.
                Telbebex.DeliveryPro.Common.Helpers.ErrorLogger.Instance.Write(error, Assembly.GetExecutingAssembly());
                return ecrData;
            }
        }

        /// <summary>
        /// Prints a label using ECR.
        /// </summary>
        public void PrintLabel(Order order, Good good, User selectedCourier)
        {
            try
            {
                // Only null is checked, not IsConnected, so a disconnected driver reaches the
                // driver calls and any exception is handled in the catch below.
                if (FP_Driver != null)
                {
                    Receipt receipt = InitLabel(order, good);

                    FP_Driver.ScriptInfo.Partner = receipt.Partner.Name;
                    // The operator field shows the selected courier rather than the logged-in
                    // user.
                    FP_Driver.ScriptInfo.Operator = selectedCourier.Name;
                    FP_Driver.ScriptInfo.PartnerAddress = receipt.Partner.Address;
                    // The second address and second phone go to the short address and note fields,
                    // which is why InitLabel keeps them separate.
                    FP_Driver.ScriptInfo.PartnerAddressShort = receipt.Partner.Address2;
                    FP_Driver.ScriptInfo.PartnerNote1 = receipt.Partner.Phone2;
                    FP_Driver.ScriptInfo.PartnerPhone = receipt.Partner.Phone;
                    FP_Driver.ScriptInfo.FreeText = order.OrderNote;

                    foreach (var item in receipt.Items)
                    {
                        FP_Driver.ReceiptAddItem("", item.Name, item.Price, item.Quantity, 1, 0, item.Description, 0);
                    }

                    bool changeForCash = false;
                    FP_Driver.ReceiptAddPayment(receipt.Payment.Cash, 0, false);
                    // The print result is ignored; the caller gets no success signal from this
                    // method.
                    FP_Driver.ReceiptPrint(true, false, false, 0, changeForCash);
                }
            }
            catch (Exception error)
            {
                // Errors are shown to the user and logged; nothing is rethrown.
                MessageBox.Show(error.ToString(), "Внимание");
                ErrorLogger.Instance.Write(error, Assembly.GetExecutingAssembly());
            }
        }
        #endregion methods
    }
}
