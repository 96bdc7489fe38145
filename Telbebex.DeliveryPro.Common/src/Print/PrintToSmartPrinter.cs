/*
 * Builds a Receipt from an order, serializes it to UTF-8 XML and posts it over HTTP to a printer
 * at a configured address. InitReceipt maps the order and stores the result in ReceiptData, and
 * PrintReceipt sends whatever is stored there, so InitReceipt has to run first. PrintReceipt first
 * checks that "{address}/test" answers, then starts an asynchronous POST to
 * "{address}/PostMessage". One callback writes the body and the next reads the reply, then logs a
 * transport or printer error. The XML bytes are built once on first use and then reused by the
 * length header and the body write. Kitchen receipts return false; fiscal receipts, labels and the
 * serial number throw NotSupportedException.
 */
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Print.Models;
using Telbebex.WarehousePro;
using System;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Xml.Serialization;
using Object = Telbebex.DeliveryPro.Common.Models.Object;

namespace Telbebex.DeliveryPro.Common.Print
{
    public class PrintToSmartPrinter : IBasePrint
    {
        string smartPrinterIpAddress;
        /// <summary>
        /// Filled by the Data getter on first read and kept for the life of the instance.
        /// </summary>
        byte[] data;
        Receipt receiptData;

        public PrintToSmartPrinter(string PrinterIpAddress)
        {
            this.smartPrinterIpAddress = PrinterIpAddress;
        }

        /// <summary>
        /// Each good becomes a ReceiptItem; the owner and location are named after currentObject
        /// and the operator after user. The whole TotalPrice is paid in cash. A null user or
        /// currentObject throws before anything is stored.
        /// </summary>
        public Receipt InitReceipt(Order currentOrder, User user, Object currentObject)
        {
            var rec = new Receipt();
            var owner = new ReceiptOwner() { Name = currentObject.Name };
            var op = new ReceiptOperator() { Name = user.Name };

            // Builds 17 pipe-separated fields: the user name goes in the second field and a single
            // space in the seventh, with the others empty. For user "Op" the result is "|Op|||||
            // |||||||||||".
            string operLine = string.Empty;

            operLine += "|";
            operLine += $"{user.Name}" + "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += " |";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";
            operLine += "|";

            var info = new ScriptInfoData() { Operator = operLine };

            var loc = new ReceiptLocation();
            loc.Name = currentObject.Name;

            // Left at its defaults; no partner data from the order is copied.
            var part = new ReceiptPartner();

            var payment = new ReceiptPayment();
            payment.Cash = currentOrder.TotalPrice;

            foreach (var good in currentOrder.Goods)
            {
                var item = new ReceiptItem(good);
                rec.Items.Add(item);
            }

            rec.Partner = part;
            rec.ScriptInfo = info;
            rec.ReceiptOperator = op;
            rec.Payment = payment;
            rec.Location = loc;
            rec.Owner = owner;
            // These fixed codes are sent unchanged on every receipt.
            rec.ReceiptType = 2;
            rec.Country = 2;
            rec.Acct = currentOrder.Acct;
            rec.OperType = 33;
            rec.TotalSum = currentOrder.TotalPrice;
            // PrintReceipt serializes the receipt stored here.
            this.ReceiptData = rec;
            return rec;
        }

        /// <summary>
        /// Always returns false and prints nothing, whatever the arguments.
        /// </summary>
        public bool PrintKitchenReceipt(Order newOrder, User currentUser, Object activeDeliveryObject)
        {
            return false;
        }

        #region XML Serialization / Deserialization

        /// <summary>
        /// Writes indented XML using tabs and no XML declaration, and returns the text of the
        /// StringWriter.
        /// </summary>
        private String Serialize<ObjType>(object obj)
        {
            var settings = new System.Xml.XmlWriterSettings();
            settings.Indent = true;
            settings.IndentChars = "\t";
            settings.OmitXmlDeclaration = true;
            XmlSerializer xs = new XmlSerializer(typeof(ObjType));
            StringWriter memoryStream = new StringWriter();
            var xmlWriter = System.Xml.XmlWriter.Create(memoryStream, settings);
            xs.Serialize(xmlWriter, obj);
            var text = memoryStream.ToString();
            xmlWriter.Close();
            return text;
        }

        /// <summary>
        /// Any failure, such as malformed XML or the wrong root element, returns default(ObjType),
        /// which is null for classes, instead of throwing.
        /// </summary>
        private ObjType Deserialize<ObjType>(string xml)
        {
            ObjType result = default(ObjType);
            try
            {

                XmlSerializer serializer = new XmlSerializer(typeof(ObjType));
                StringReader reader = new StringReader(xml);
                result = (ObjType)serializer.Deserialize(reader);
                return result;
            }
            catch { return result; }
        }

        #endregion

        public ECRData PrintFiscalBon(Order newOrder, User currentUser, Object activeDeliveryObject, string uniqueSaleNumber)
        {
            throw new NotSupportedException();
        }

        public void PrintLabel(Order order, Good good, User selectedCourier)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Set only by InitReceipt and read when Data first builds the XML.
        /// </summary>
        private Receipt ReceiptData { get; set; }

        /// <summary>
        /// True means the test address answered and the POST was started, not that the printer
        /// accepted the receipt; that result arrives later and only errors are logged. False means
        /// the test failed or the POST could not be started.
        /// </summary>
        public bool PrintReceipt()
        {
            if (!this.TestPrinter(GetDeviceTestToolPath))
                return false;
            else
                return this.SendDataAsync();
        }

        /// <summary>
        /// Any readable response counts as success, and its body is discarded. An HTTP error
        /// status, an unreachable host or an invalid address throws and gives false. The argument
        /// is the full address prefix, not just an IP.
        /// </summary>
        private bool TestPrinter(string ip)
        {
            String XmlizedString = String.Empty;
            try
            {
                WebRequest request = WebRequest.Create($"{ip}/test");
                request.Method = "GET";
                request.ContentType = "application/x-www-form-urlencoded";
                using (var stream = new StreamReader(request.GetResponse().GetResponseStream())) XmlizedString = stream.ReadToEnd();
                return true;
            }
            catch { return false; }
        }

        /// <summary>
        /// The first read serializes ReceiptData with XmlSerializer and encodes it as UTF-8. Later
        /// reads return the same bytes, so ContentLength and the written body always agree.
        /// </summary>
        private byte[] Data
        {
            get
            {
                if (this.data == null)
                {
                    var serializer = new XmlSerializer(typeof(Receipt));
                    var writer = new StringWriter();
                    serializer.Serialize(writer, this.ReceiptData);
                    string xmlFormat = writer.ToString();// резултантен xml !!!
                    this.data = Encoding.UTF8.GetBytes(xmlFormat);
                }
                return this.data;
            }
        }

        /// <summary>
        /// Returns as soon as BeginGetRequestStream is called. Reading Data here runs the
        /// serialization, so an error there or in creating the request is caught and returns false.
        /// </summary>
        private bool SendDataAsync()
        {
            try
            {
                WebRequest request = WebRequest.Create($"{GetDeviceTestToolPath}/PostMessage");
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";

                // ContentLength has to be set before the request stream is opened, and
                // GetRequestStreamCallback then writes exactly this many bytes.
                request.ContentLength = this.Data.Length;
                request.BeginGetRequestStream(new AsyncCallback(GetRequestStreamCallback), request);
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// Runs on a thread-pool thread. It writes the bytes and closes the request stream through
        /// the using block before BeginGetResponse, so the body is complete when the response is
        /// requested.
        /// </summary>
        private void GetRequestStreamCallback(IAsyncResult asynchronousResult)
        {
            HttpWebRequest request = (HttpWebRequest)asynchronousResult.AsyncState;
            using (Stream postStream = request.EndGetRequestStream(asynchronousResult))
            {
                postStream.Write(this.Data, 0, this.Data.Length);
            }
            // Start the response
            request.BeginGetResponse(new AsyncCallback(GetResponseCallback), request);
        }

        /// <summary>
        /// Runs on a thread-pool thread, where an escaping exception would end the program. An HTTP
        /// error, a reply that can't be read and the error the printer answers go to the error log.
        /// </summary>
        private void GetResponseCallback(IAsyncResult asynchronousResult)
        {
            try
            {
            using (HttpWebResponse response = (HttpWebResponse)((HttpWebRequest)asynchronousResult.AsyncState).EndGetResponse(asynchronousResult))
            {
                using (Stream streamResponse = response.GetResponseStream())
                {
                    using (StreamReader streamRead = new StreamReader(streamResponse))
                    {
                        string responseString = streamRead.ReadToEnd();
                        // These replacements turn a reply with escaped slashes and quotes back
                        // into XML: "<\/Error>" becomes "</Error>" and "\"" becomes a plain quote.
                        responseString = responseString.Replace("<\\/", "</");
                        responseString = responseString.Replace("\\/>", "/>");
                        responseString = responseString.Replace("\\/", "/");
                        responseString = responseString.Replace("\\\"", "\"");
                        // This drops the surrounding quotes. A reply shorter than two characters
                        // makes Substring throw, and the error is logged below.
                        responseString = responseString.Substring(1, responseString.Length - 2);

                        // The XML root has to match ReceiptResult, otherwise Deserialize throws
                        // and the error is logged.
                        var serializer = new XmlSerializer(typeof(ReceiptResult));

                        using (TextReader tr = new StringReader(responseString))
                        {
                            var res = (ReceiptResult)serializer.Deserialize(tr);
                            if (!string.IsNullOrEmpty(res.Error))
                                throw new InvalidOperationException(res.Error);
                        }
                    }
                }
            }
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, Assembly.GetExecutingAssembly());
            }
        }

        /// <summary>
        /// Returns the configured address unchanged; it is the base for both the /test and
        /// /PostMessage requests.
        /// </summary>
        protected string GetDeviceTestToolPath => this.smartPrinterIpAddress;

        /// <summary>
        /// Reading this property always throws NotSupportedException.
        /// </summary>
        public string DeviceSerialNumber => throw new NotSupportedException();
    }
}
