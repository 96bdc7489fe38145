/*
 * Turns DataTable rows into model objects: orders, kitchen orders, partners, goods, users, Object
 * records, goods groups and call history. The order parsers walk the rows in sequence and start a
 * new order whenever Acct or OperType differs from the current order's, so each order's rows must
 * arrive next to each other. Every row becomes one Good attached to the current order. Callers
 * pass delegates that supply an order's note and status (called once or twice per new order) and a
 * tax group's percent (called once per row). The readiness filters share one private check that
 * treats a good with SrcDocID -1 as ready.
 */
using System;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.DataManagement;
using Telbebex.DeliveryPro.Common.DataManagement.Repository;
using Telbebex.DeliveryPro.Common.Enums;
using Telbebex.DeliveryPro.Common.Models;
using Object = Telbebex.DeliveryPro.Common.Models.Object;

namespace Telbebex.DeliveryPro.Common.Helpers
{
	/// <summary>
	/// Stateless static helpers that keep nothing between calls, so each result depends only on the
	/// rows, the passed delegates and repositories, and, for users, the database and
	/// ConfigurationManager.
	/// </summary>
	internal class DeliveryCommonDataHelper
	{
		/// <summary>
		/// Builds full orders with partner, user, price and tax data, summing each order's
		/// TotalPrice from its rows. An order is added to the list only when the next order starts
		/// or after the loop, so the last one is always appended. With no rows, the appended order
		/// is the one created before the loop.
		/// </summary>
		internal static System.Collections.Generic.IList<Order> ParseOrderData(DataTable dtTable, Func<Order, Order> GetOrderNote, Func<int, double> GetTaxPercent)
        {
            var partner = new Partner();
            var user = new User();
            var good = new Good();
            System.Collections.Generic.IList<Order> OrderList = new ObservableCollection<Order>();
            var order = new Order();

            foreach (DataRow dr in dtTable.Rows)
            {
                var priceGroup = (int)dr["PriceGroup"] == 11 ? 1:(int)dr["PriceGroup"];
                var acct = (int) dr["Acct"];
                var operType = (int)dr["OperType"];
                // Both price and GoodPrice read the same column, GoodPriceOut{n}; PriceGroup 11
                // reads GoodPriceOut1 and PriceGroup 4 reads GoodPriceOut4. With GoodPriceOut4 at
                // 2.5 and Qtty 3, price is 7.5. A column missing for the group makes the DataRow
                // indexer throw ArgumentException.
                var price = (double) dr[string.Format("GoodPriceOut{0}", priceGroup)]*(double) dr["Qtty"];
                good = new Good
                {
                    Name = dr["GoodName"].ToString(), 
                    GoodPrice = (double) dr[string.Format("GoodPriceOut{0}", priceGroup)],
                    Qtty = (double) dr["Qtty"], 
                    Id = (int) dr["GoodId"], 
                    Description = dr["Note"].ToString(),
                    IsReady = (int)dr["SrcDocID"],
                    Code = dr["GoodCode"].ToString(),
                    TaxGroup = (int) dr["TaxGroup"],
                    TaxPercent = GetTaxPercent((int)dr["TaxGroup"])
                };
                // The good's TotalPrice equals the per-row price that is added to the order total
                // below.
                good.TotalPrice = good.GoodPrice*good.Qtty;
                
                // A change in either Acct or OperType closes the current order, so rows with one
                // Acct but two OperTypes become two separate orders.
                if (order.Acct != acct || order.OperType != operType)
                {
                    // Every order built below gets a Partner, while the starting order gets none
                    // in this method; the check relies on that to skip the starting order.
                    if (order.Partner != null)
                    {
                        OrderList.Add(order);
                    }

                    partner = new Partner 
                              {
                                  Address = dr["Address"].ToString(),
                                  Address2 = dr["Address2"].ToString(),
                                  Name = dr["PartnerName"].ToString(), 
                                  Id = (int) dr["PartnerID"], 
                                  PhoneNumber = dr["Phone"].ToString(), 
                                  PhoneNumber2 = dr["Phone2"].ToString(), 
                                  PriceGroup = (int) dr["PriceGroup"]
                              };
                    user = new User {Name = dr["UserName"].ToString(), Id = (int) dr["UserID"]};
                    order = new Order {ObjectName = dr["ObjectName"].ToString(),
                                    Acct = acct,
                                    Date = (DateTime) dr["Date"],
                                    Note = dr["Note"].ToString(),
                                    User = user, 
                                    Partner = partner,
                        ObjectID = (int)dr["ObjectID"],
                        OperType = (int)dr["OperType"]
                    };
                    // The delegate receives the new order, and only OrderNote and OrderTime are
                    // copied from what it returns, so it may return a different instance.
                    var resultOrder = GetOrderNote(order);
                    order.OrderNote = resultOrder.OrderNote;
                    order.OrderTime = resultOrder.OrderTime;


                    // The row that opens an order also carries a good, so its price and good are
                    // added here as well as in the else branch.
                    order.TotalPrice += price;
                    order.Goods.Add(good);
                }
                else
                {
                    order.TotalPrice += price;
                    order.Goods.Add(good);
                }
            }
            OrderList.Add(order);
            return OrderList;
        }

        /// <summary>
        /// Builds lighter kitchen orders: partner and user carry only IDs, goods carry GroupID and
        /// Recipe but no price, and OrderStatus is cast straight from the row's number. The last
        /// order is appended after the loop unconditionally.
        /// </summary>
        internal static System.Collections.Generic.List<KitchenOrder> ParseKitchenOrderData(DataTable dtTable, Func<IOrder, IOrder> GetOrderNote)
        {
            var good = new Good();
            var partner = new Partner();
            var user = new User();
            var OrderList = new System.Collections.Generic.List<KitchenOrder>();
            var order = new KitchenOrder();

            foreach (DataRow dr in dtTable.Rows)
            {
                var acct = (int)dr["Acct"];
                var operType = (int)dr["OperType"];
               

                // Partner and User are built for every row, but only the first row of each order
                // attaches them.
                partner = new Partner {Id = (int)dr["PartnerID"] };
                user = new User {Id = (int) dr["UserID"]};

                good = new Good
                {
                    Id = (int)dr["GoodID"],
                    Name = dr["GoodName"].ToString(),
                    Qtty = (double)dr["Qtty"],
                    Description = dr["Note"].ToString(),
                    IsReady = (int)dr["SrcDocID"],
                    GroupID = (int)dr["GroupID"],
                    Recipe = dr["Recipe"].ToString()
                };

                if (order.Acct != acct || order.OperType != operType)
                {
                    // Orders are flushed only when their Acct is non-zero; an order whose Acct is
                    // 0 is replaced without being added.
                    if (order.Acct != 0)
                    {
                        OrderList.Add(order);
                    }
                    order = new KitchenOrder();

                    order.Acct = acct;
                    order.Date = (DateTime)dr["UserRealTime"];
                    order.Note = dr["Note"].ToString();
                    order.OperType = (int) dr["OperType"];
                   
                    order.User = user;
                    order.Partner = partner;
                    order.OrderStatus = (OrderStatus)dr["OrderStatus"];
                    // GetOrderNote receives the KitchenOrder as an IOrder, and only OrderNote is
                    // taken from its result.
                    order.OrderNote = GetOrderNote(order).OrderNote;
                    order.Goods.Add(good);
                }
                else
                {
                    order.Goods.Add(good);
                }
            }
            OrderList.Add(order);
            return OrderList;
        }

        /// <summary>
        /// Works like ParseOrderData but keeps an order only when every good in it is ready,
        /// meaning each of its rows has SrcDocID -1. Rows with SrcDocID -1, -1 and 7 drop the
        /// order. The partner gets no PriceGroup, goods get no Code, and OperatorID is read into
        /// the order.
        /// </summary>
        internal static System.Collections.Generic.IList<Order> ParseUnassignedOrdersData(DataTable dtTable, Func<Order, Order> GetOrderNote, Func<int, double> GetTaxPercent)
        {
            var partner = new Partner();
            var user = new User();
            var good = new Good();
            System.Collections.Generic.IList<Order> orderList = new System.Collections.Generic.List<Order>();
            var order = new Order();

            foreach (DataRow dr in dtTable.Rows)
            {
                var priceGroup = (int)dr["PriceGroup"] == 11 ? 1 : (int)dr["PriceGroup"];
                var acct = (int)dr["Acct"];
                var operType = (int) dr["OperType"];
                good = new Good
                       {
                           Name = dr["GoodName"].ToString(), 
                           GoodPrice = (double)dr[string.Format("GoodPriceOut{0}", priceGroup)],
                           Qtty = (double)dr["Qtty"],
                           Id = (int)dr["GoodId"],
                           Description = dr["Note"].ToString(),
                           IsReady = (int)dr["SrcDocID"],
                           TaxGroup = (int)dr["TaxGroup"],
                           TaxPercent = GetTaxPercent((int)dr["TaxGroup"])
                       };

                if (order.Acct != acct || order.OperType != operType)
                {
                    // Readiness is judged only once an order is complete, when the next order
                    // starts, because later rows may still add unready goods.
                    if (order.Partner != null && ChekIfAllGoodsInOrderAreReady(order))
                    {
                        orderList.Add(order);
                    }
                    partner = new Partner {
                                  Address = dr["Address"].ToString(),
                                  Address2 = dr["Address2"].ToString(),
                                  Name = dr["PartnerName"].ToString(), 
                                  Id = (int) dr["PartnerID"], 
                                  PhoneNumber = dr["Phone"].ToString(), 
                                  PhoneNumber2 = dr["Phone2"].ToString(),
                                  
                    };
                    user = new User {Name = dr["UserName"].ToString(), Id = (int) dr["UserID"]};
                    order = new Order {
                                    Acct = acct,
                                    Date = (DateTime) dr["UserRealTime"],
                                    Note = dr["Note"].ToString(),
                                    OperatorID = (int) dr["OperatorID"],
                                    User = user, 
                                    Partner = partner,
                        ObjectID = (int)dr["ObjectID"],
                        OperType = (int)dr["OperType"]
                    };
                    order.OrderNote = GetOrderNote(order).OrderNote;
                    order.Goods.Add(good);                    
                }
                else
                {
                    order.Goods.Add(good);
                }
                // The total is added after the branch so that both the opening row and later rows
                // count: rows of 2 × 1.5 and 1 × 4 give 7.
                order.TotalPrice += good.GoodPrice * good.Qtty;
            }

            // The last order gets the same readiness test, but without the Partner check applied
            // inside the loop.
            if (ChekIfAllGoodsInOrderAreReady(order))
            {
                orderList.Add(order);
            }
            return orderList;
        }
       
        /// <summary>
        /// Keeps orders that are fully ready and whose OrderStatus, as returned by GetOrderNote,
        /// equals status. GetOrderNote is called twice per new order: once for the note and once
        /// for the status.
        /// </summary>
        internal static System.Collections.Generic.IList<Order> ParseReadyOrdersByDeliveryGuyData(DataTable dtTable, OrderStatus status, Func<Order, Order> GetOrderNote, Func<int, double> GetTaxPercent)
        {
            var partner = new Partner();
            var user = new User();
            var good = new Good();
            System.Collections.Generic.IList<Order> orderList = new System.Collections.Generic.List<Order>();
            var order = new Order();
            // isReady is shared across orders; inside the loop it is reassigned before each use,
            // but after the loop it is recomputed only when the last order has goods.
            var isReady = false;
            foreach (DataRow dr in dtTable.Rows)
            {
                var priceGroup = (int)dr["PriceGroup"] == 11 ? 1 : (int)dr["PriceGroup"];
                var acct = (int)dr["Acct"];
                var operType = (int)dr["OperType"];

                good = new Good
                {
                    Name = dr["GoodName"].ToString(),
                    GoodPrice = (double)dr[string.Format("GoodPriceOut{0}", priceGroup)],
                    Qtty = (double)dr["Qtty"],
                    Id = (int)dr["GoodId"],
                    Description = dr["Note"].ToString(),
                    IsReady = (int)dr["SrcDocID"],
                    TaxGroup = (int)dr["TaxGroup"],
                    TaxPercent = GetTaxPercent((int)dr["TaxGroup"])
                };

                if (order.Acct != acct || order.OperType != operType)
                {
                    if (order.Partner != null)
                    {
                        isReady = ChekIfAllGoodsInOrderAreReady(order);
                        if (isReady && order.OrderStatus == status)
                        {
                            orderList.Add(order);
                        }
                    }
                    partner = new Partner {
                                  Address = dr["Address"].ToString(),
                                  Address2 = dr["Address2"].ToString(),
                                  Name = dr["PartnerName"].ToString(), 
                                  Id = (int) dr["PartnerID"], 
                                  PhoneNumber = dr["Phone"].ToString(), 
                                  PhoneNumber2 = dr["Phone2"].ToString()
                    };
                    user = new User {Name = dr["UserName"].ToString(), Id = (int) dr["UserID"]};
                    order = new Order
                    {
                        Acct = acct,
                        Date = (DateTime)dr["UserRealTime"],
                        Note = dr["Note"].ToString(),
                        OperatorID = (int)dr["OperatorID"],
                        User = user,
                        Partner = partner,
                        ObjectID = (int)dr["ObjectID"],
                        OperType = (int)dr["OperType"]
                    };
                    order.OrderNote = GetOrderNote(order).OrderNote;
                    order.OrderStatus = GetOrderNote(order).OrderStatus;
                    order.Goods.Add(good);
                }
                else
                {
                    order.Goods.Add(good);
                }
                order.TotalPrice += good.GoodPrice * good.Qtty;
            }
            // With no rows, and a starting order without goods, isReady stays false and nothing is
            // added.
            if (order.Goods.Count > 0)
            {
                isReady = ChekIfAllGoodsInOrderAreReady(order);
            }
            // The last order faces the same readiness and status tests as the orders added inside
            // the loop.
            if (isReady && order.OrderStatus == status)
            {
                orderList.Add(order);
            }
            return orderList;
        }
        
        /// <summary>
        /// Builds one Order per row, with no goods or totals, fetching User and Partner through the
        /// repositories once each per row. A row is kept if its Acct is new or its status differs
        /// from the first kept order with that Acct. Rows (5, A), (5, A), (5, B) give two orders,
        /// while (5, A), (5, B), (5, B) give three, because only the first entry is compared.
        /// </summary>
        internal static System.Collections.Generic.IList<Order> ParseOrdersByAcctFileterData(DataTable dtTable, UserRepository userRepo, PartnerRepository partnersRepo)
        {
            System.Collections.Generic.IList<Order> OrderList = new System.Collections.Generic.List<Order>();

            foreach (DataRow dr in dtTable.Rows)
            {
                var order = new Order();
                order.Acct = (int)dr["Acct"];
                order.Date = (DateTime)dr["UserRealTime"];
                order.Note = dr["Note"].ToString();
                order.OrderStatus = (OrderStatus)dr["OrderStatus"];
                order.User = userRepo.GetById((int)dr["UserID"]);
                order.Partner = partnersRepo.GetById((int)dr["PartnerID"]);
                // This direct cast needs RefuseNote to hold a string; a DBNull value throws
                // InvalidCastException, unlike the ToString() reads used for the other text
                // columns.
                order.RefuseNote = (string)dr["RefuseNote"];

                if (OrderList.Any(x => x.Acct == order.Acct ))
                {
                    if (OrderList.FirstOrDefault(x => x.Acct == order.Acct).OrderStatus != order.OrderStatus)
                    {
                        OrderList.Add(order);
                    }
                }
                else
                {
                    OrderList.Add(order);
                }
            }
            // The result is sorted by Acct; OrderBy is stable, so entries sharing an Acct keep
            // their row order.
            return OrderList.OrderBy(o => o.Acct).ToList();
        }
        
        /// <summary>
        /// Builds orders without partner or user, and adds each one to the list at the moment it is
        /// created if its status from GetOrderNote is 0 or below or its OperType is 2. Later rows
        /// still add goods and price to that same instance, so listed orders end with complete
        /// totals. Orders that fail the test are still built, then discarded.
        /// </summary>
        internal static System.Collections.Generic.IList<Order> ParsePartnerOrdersData(DataTable dtTable, Func<Order, Order> GetOrderNote)
        {
            System.Collections.Generic.IList<Order> OrderList = new System.Collections.Generic.List<Order>();
            var good = new Good();
            var order = new Order();

            foreach (DataRow dr in dtTable.Rows)
            {
                var priceGroup = (int)dr["PriceGroup"] == 11 ? 1 : (int)dr["PriceGroup"];
                var acct = (int) dr["Acct"];
                var operType = (int) dr["OperType"];
                var price = (double) dr[string.Format("GoodPriceOut{0}", priceGroup)] * (double) dr["Qtty"];
                good = new Good {
                                    Name = dr["GoodName"].ToString(), 
                                    GoodPrice = (double) dr[string.Format("GoodPriceOut{0}", priceGroup)],
                                    Qtty = (double) dr["Qtty"], 
                                    Id = (int) dr["GoodId"], 
                                    Description = dr["Note"].ToString(),
                                    Code = dr["GoodCode"].ToString(),
                                    IsReady = (int)dr["SrcDocID"],
                 };
                good.TotalPrice = good.GoodPrice * good.Qtty;
              

                if (order.Acct != acct || order.OperType != operType)
                {
                    order = new Order {
                                       Acct = acct,
                                       Date = (DateTime) dr["UserRealTime"],
                                       Note = dr["Note"].ToString(), 
                                       OperType = (int) dr["OperType"],
                                       OperatorID = (int) dr["OperatorID"], 
                    };
                    order.OrderNote = GetOrderNote(order).OrderNote;
                    order.OrderStatus = GetOrderNote(order).OrderStatus;
                    order.TotalPrice += price;
                   
                    order.Goods.Add(good);
                    // The int cast compares the enum's underlying number, so any status whose
                    // value is 0 or negative passes.
                    if((int)order.OrderStatus <= 0 || order.OperType == 2 )
                    {
                        OrderList.Add(order);
                    }
                }
                else
                {
                    order.TotalPrice += price;
                    order.Goods.Add(good);
                }
            }
            return OrderList;
        }
        
        // Откликва метода за парсване на информацията за фирмите
        internal static System.Collections.Generic.IList<Partner> ParsePartnerData(DataTable dtTable)
        {
            System.Collections.Generic.IList<Partner> partners = new System.Collections.Generic.List<Partner>();

            foreach(DataRow dr in dtTable.Rows)
            {
                var partner = new Partner
                {
                    Id = (int)dr["ID"],
                    Name = dr["Company"].ToString(),
                    PhoneNumber = dr["Phone"].ToString(),
                    PhoneNumber2 = dr["Phone2"].ToString(),
                    Address = dr["Address"].ToString(),
                    Address2 = dr["Address2"].ToString(),
                    City = dr["City"].ToString(),
                    PriceGroup = (int)dr["PriceGroup"]
                };
                partners.Add(partner);
            }
            return partners;
        }

        // Откликва метода за парсване на информацията за стоките
        internal static System.Collections.Generic.IList<Good> ParseGoodsData(DataTable dtTable)
        {
            System.Collections.Generic.IList<Good> goods = new System.Collections.Generic.List<Good>();

            foreach(DataRow dr in dtTable.Rows)
            {
                var good = new Good
                {
                    Name = dr["Name"].ToString(),
                    PriceOut1 = (double)dr["PriceOut1"],
                    PriceOut2 = (double)dr["PriceOut2"],
                    PriceOut3 = (double)dr["PriceOut3"],
                    PriceOut4 = (double)dr["PriceOut4"],
                    PriceOut5 = (double)dr["PriceOut5"],
                    PriceOut6 = (double)dr["PriceOut6"],
                    PriceOut7 = (double)dr["PriceOut7"],
                    PriceOut8 = (double)dr["PriceOut8"],
                    PriceOut9 = (double)dr["PriceOut9"],
                    PriceOut10 = (double)dr["PriceOut10"],
                    GroupID = (int)dr["GroupID"],
                    Code = dr["Code"].ToString(),
                    Id = (int)dr["ID"],
                    PriceIn = (double) dr["PriceIn"],
                    TaxGroup = (int) dr["TaxGroup"]
                };
                // GoodPrices repeats the ten prices in order, so PriceOut n sits at GoodPrices[n -
                // 1], with PriceOut1 at index 0 and PriceOut10 at index 9.
                good.GoodPrices = new System.Collections.Generic.List<double>();
                good.GoodPrices.Add(good.PriceOut1);
                good.GoodPrices.Add(good.PriceOut2);
                good.GoodPrices.Add(good.PriceOut3);
                good.GoodPrices.Add(good.PriceOut4);
                good.GoodPrices.Add(good.PriceOut5);
                good.GoodPrices.Add(good.PriceOut6);
                good.GoodPrices.Add(good.PriceOut7);
                good.GoodPrices.Add(good.PriceOut8);
                good.GoodPrices.Add(good.PriceOut9);
                good.GoodPrices.Add(good.PriceOut10);
                goods.Add(good);
            }
            return goods;
        }

        // Откликва метода за парсване на информацията за потребителите
        internal static System.Collections.Generic.IList<User> ParseUserData(DataTable dataTable, Database Database, bool GetCouriersOnly)
        {
            var users = new System.Collections.Generic.List<User>();
            foreach(DataRow dr in dataTable.Rows)
            {
                // A user counts as a courier when the row's UserID column is non-null; the user's
                // own Id comes from the ID column.
                bool isDeliveryGuy = !dr.IsNull("UserID");
                var user = new User
                {
                    Name = dr["Name"].ToString(),
                    Id = (int)dr["ID"],
                    IsDeliveryGuy = isDeliveryGuy,      
                    UserLevel = (int) dr["UserLevel"],
                    Code = dr["Code"].ToString()
                };
                if (GetCouriersOnly)
                {
                    // IsFree is read only in courier mode, so that column is needed only then.
                    user.IsFree = (bool) dr["IsFree"];
                }

                // One scalar query runs per row, fetching a per-user configuration value by the
                // user's Id.
                var sql = string.Format("SELECT [Value] FROM Configuration WHERE UserID={0} AND [Key]='configkey47'", user.Id);
                var result=(string)Database.ExecuteScalar(sql);
                int resultInt = 0;
                // A missing or non-numeric value leaves resultInt at 0, because int.TryParse sets
                // its output to 0 when it fails.
                int.TryParse(result, out resultInt);
                // With 0 the user is kept whichever delivery object is active; otherwise the value
                // must match the active object's Id. A value of 3 keeps the user only while object
                // 3 is active.
                if (resultInt == 0 || resultInt == ConfigurationManager.Instance.Configuration.ActiveDeliveryObject.Id)
                {
                    users.Add(user);
                }
            }
            // After the configuration filter, the same rows yield either only couriers or only
            // non-couriers, depending on GetCouriersOnly.
            if (GetCouriersOnly)
            {
                return users.Where(u => u.IsDeliveryGuy).ToList();
            }
            else
                return users.Where(u => u.IsDeliveryGuy==false).ToList();
           
        }

        // Откликва метода за парсване на информацията за обектите
        internal static System.Collections.Generic.IList<Object> ParseObjectData(DataTable dtTable)
        {
            System.Collections.Generic.List<Object> objects = new System.Collections.Generic.List<Object>();

            foreach (DataRow dr in dtTable.Rows)
            {
                var obj = new Object
                {
                    Name = dr["Name"].ToString(),
                    Id = (int)dr["ID"]
                };
                objects.Add(obj);
            }
            return objects;
        }

        // Откликва метода за парсване на информацията за групите от стоки
        internal static System.Collections.Generic.IList<GoodGroup> ParseGoodGroupData(DataTable dtTable)
        {
            System.Collections.Generic.List<GoodGroup> GoodGroups = new System.Collections.Generic.List<GoodGroup>();

            foreach (DataRow dr in dtTable.Rows)
            {
                var goodGroup = new GoodGroup
                {
                    Id = (int)dr["ID"],
                    Name = dr["Name"].ToString(),
                    Code = dr["Code"].ToString()
                };
                GoodGroups.Add(goodGroup);
            }
            return GoodGroups;
        }

        // Откликва метода за парсване на историята за входящи и изходящи обаждания
        internal static System.Collections.Generic.IList<CallHistory> ParseCallHistoryData(DataTable dtTable)
        {
            var callHistoryRecords = new System.Collections.Generic.List<CallHistory>();
            Partner partner;
            User user;
            
            foreach (DataRow row in dtTable.Rows)
            {
                // These Partner and User objects carry only names and a phone number from the call
                // row, with no IDs.
                partner = new Partner {Name = row["ClientName"].ToString(), PhoneNumber = row["ClientPhoneNumber"].ToString()};
                user = new User { Name = row["OperatorName"].ToString() };
                   

                // Only the value 1 counts as answered or blocked; 0 or any other number gives
                // false.
                var callHistoryRecord = new CallHistory
                {
                    Partner = partner,
                    DateTime = (DateTime)row["CallDate"],
                    IsAnswered = ((int)row["CallState"]) == 1,
                    CallDuration = (int)row["CallDuration"],
                    Location = row["Location"].ToString(),
                    IsBlocked = ((int)row["IsBlocked"]) == 1,
                    Description = row["CallDescription"].ToString(),
                    User = user
                };

                callHistoryRecords.Add(callHistoryRecord);
            }

            return callHistoryRecords;
        }

        /// <summary>
        /// Uses the same grouping and pricing as ParseOrderData, but without tax data or OrderTime,
        /// and with Date taken from UserRealTime. The final order is appended unconditionally after
        /// the loop.
        /// </summary>
        internal static System.Collections.Generic.IList<Order> ParseSaleReportData(DataTable dtTable, Func<Order, Order> GetOrderNote)
        {
            var partner = new Partner();
            var user = new User();
            var good = new Good();
            System.Collections.Generic.IList<Order> OrderList = new ObservableCollection<Order>();
            var order = new Order();

            foreach (DataRow dr in dtTable.Rows)
            {
                var priceGroup = (int)dr["PriceGroup"] == 11 ? 1 : (int)dr["PriceGroup"];
                var acct = (int)dr["Acct"];
                var operType = (int)dr["OperType"];
                var price = (double)dr[string.Format("GoodPriceOut{0}", priceGroup)] * (double)dr["Qtty"];
                good = new Good
                {
                    Name = dr["GoodName"].ToString(),
                    GoodPrice = (double)dr[string.Format("GoodPriceOut{0}", priceGroup)],
                    Qtty = (double)dr["Qtty"],
                    Id = (int)dr["GoodId"],
                    Description = dr["Note"].ToString(),
                    IsReady = (int)dr["SrcDocID"],
                    Code = dr["GoodCode"].ToString()
                };
                good.TotalPrice = good.GoodPrice * good.Qtty;

                if (order.Acct != acct || order.OperType != operType)
                {
                    if (order.Partner != null)
                    {
                        OrderList.Add(order);
                    }

                    partner = new Partner
                    {
                        Address = dr["Address"].ToString(),
                        Address2 = dr["Address2"].ToString(),
                        Name = dr["PartnerName"].ToString(),
                        Id = (int)dr["PartnerID"],
                        PhoneNumber = dr["Phone"].ToString(),
                        PhoneNumber2 = dr["Phone2"].ToString(),
                        PriceGroup = (int)dr["PriceGroup"]
                    };
                    user = new User { Name = dr["UserName"].ToString(), Id = (int)dr["UserID"] };
                    order = new Order
                    {
                        Acct = acct,
                        Date = (DateTime)dr["UserRealTime"],
                        Note = dr["Note"].ToString(),                      
                        User = user,
                        Partner = partner,
                        ObjectID = (int)dr["ObjectID"],
                        OperType = (int)dr["OperType"]
                    };

                    var resultOrder = GetOrderNote(order);
                    order.OrderNote = resultOrder.OrderNote;
                    order.TotalPrice += price;
                    order.Goods.Add(good);
                }
                else
                {
                    order.TotalPrice += price;
                    order.Goods.Add(good);
                }
            }
            OrderList.Add(order);
            return OrderList;
        }

        // Проверява дали всички стоки за поръчката са готови
        private static bool ChekIfAllGoodsInOrderAreReady(Order order)
        {
            // List.TrueForAll returns true for an empty list, so an order without goods counts as
            // ready.
            return order.Goods.TrueForAll(g => g.IsReady == -1);
        }       
    }
}
