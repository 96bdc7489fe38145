/*
 * Tests the smart-printer client against a printer at the configured address and against an
 * unreachable one. The first test sends a two-item order and then polls a folder for a new receipt
 * file, which it parses as XML to check the items, cash, owner and operator. It then sends an
 * empty order and polls the application's .Log files until a refusal message appears once more. On
 * each printer, InitReceipt is called before PrintReceipt.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml.Linq;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Print;
using Object = Telbebex.DeliveryPro.Common.Models.Object;

namespace Telbebex.Delivery.Tests
{
    public class PrintingTests
    {
        /// <summary>
        /// The folder searched for kept receipts; its listing before printing is compared with
        /// later listings to find the new file.
        /// </summary>
        private const string Kept = "/tmp/telbebex-smartprinter";

        private static Order NewOrder()
        {
            // Totals by hand: 12.5 × 1 + 7.5 × 2 = 27.5, which is also the cash the receipt must
            // show.
            var order = new Order { Acct = 7, TotalPrice = 27.5 };
            order.Goods.Add(new Good { Code = "P1", Name = "Pizza Margherita", GoodPrice = 12.5, Qtty = 1, TaxGroup = 2 });
            order.Goods.Add(new Good { Code = "L1", Name = "Lemonade", GoodPrice = 7.5, Qtty = 2, TaxGroup = 2 });
            return order;
        }

        [Fact]
        public void TheSmartPrinterGetsTheOrderAsAReceiptAndKeepsIt()
        {
            // fresh is true, so the program settings for this name are started anew before the
            // printer address is read from them.
            string address = TestDatabase.Settings("telbebex_delivery_printer", true).SmartPrinterAddress;
            Directory.CreateDirectory(Kept);
            string[] before = Directory.GetFiles(Kept);
            var printer = new PrintToSmartPrinter(address);
            printer.InitReceipt(NewOrder(), new User { Name = "Ivan" }, new Object { Name = "Pizzeria Center" });

            Assert.True(printer.PrintReceipt());
            string file = null;
            // Polls up to 100 times, 100 ms apart (about ten seconds), for a file absent from the
            // earlier listing; if none appears, file stays null and the read below throws.
            for (int i = 0; i < 100 && file == null; i++, Thread.Sleep(100))
                file = Directory.GetFiles(Kept).Except(before).FirstOrDefault();
            XElement receipt = XElement.Parse(File.ReadAllText(file));
            Assert.Equal(new[] { "Pizza Margherita", "Lemonade" }, receipt.Element("Items").Elements().Select(i => (string)i.Element("Name")));
            Assert.Equal(27.5, (double)receipt.Element("Payment").Element("Cash"));
            Assert.Equal("Pizzeria Center", (string)receipt.Element("Owner").Element("Name"));
            // Only the first six characters are compared, so whatever the operator field holds
            // after "|Ivan|" does not matter.
            Assert.Equal("|Ivan|", ((string)receipt.Element("ScriptInfo").Element("Operator")).Substring(0, 6));

            // The printer refuses a receipt without items; its answer goes to the error log.
            Func<int> refusals = () => Directory.GetFiles(Telbebex.Common.CommonModule.GetApplicationDataPath(), "*.Log")
                .Sum(f => File.ReadAllText(f).Split(new[] { "The receipt has no items" }, StringSplitOptions.None).Length - 1);
            // The count before the empty order is sent; in each log, splitting on the message
            // gives one more piece than there are matches, hence the minus one per file.
            int refused = refusals();
            var empty = new PrintToSmartPrinter(address);
            empty.InitReceipt(new Order(), new User { Name = "Ivan" }, new Object { Name = "Pizzeria Center" });
            // PrintReceipt still returns true for an order without goods, so the refusal shows
            // only in the log, which is polled until the count rises.
            Assert.True(empty.PrintReceipt());
            for (int i = 0; i < 100 && refusals() == refused; i++)
                Thread.Sleep(100);
            Assert.Equal(refused + 1, refusals());
        }

        [Fact]
        public void AnUnreachablePrinterPrintsNothing()
        {
            // Nothing is expected to listen on port 9 of the loopback address, so both print calls
            // must return false instead of throwing.
            var printer = new PrintToSmartPrinter("http://127.0.0.1:9");
            printer.InitReceipt(NewOrder(), new User { Name = "Ivan" }, new Object { Name = "Pizzeria Center" });
            Assert.False(printer.PrintReceipt());
            Assert.False(printer.PrintKitchenReceipt(NewOrder(), new User(), new Object()));
        }
    }
}
