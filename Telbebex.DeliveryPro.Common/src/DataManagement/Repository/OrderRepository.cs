/*
 * Reads and writes delivery orders kept in two SQL tables: Operations holds one row per ordered
 * good, keyed by account number (Acct) and OperType, and OrdersInfo holds one row per status an
 * order has reached. Add, ChangeOrderOperType, AssigneOrderToSupplier and AddSaleOperation wrap
 * their statements in a transaction on the shared Database and roll back when a step throws.
 * Readers build SQL text, fetch a DataTable and hand it to a DeliveryCommonDataHelper parser,
 * passing GetOrderInfoByOrderAcct and GetTaxPercent as callbacks that run further queries per
 * order or per tax group. Because OrdersInfo gains a row per status, several readers take the
 * highest OrderStatus per Acct as the current one. Add, AddSaleOperation and ChangeOrderStatus
 * first set a bg-BG based culture on the calling thread, so numbers and dates written into SQL
 * text use fixed separators.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;

using Telbebex.Common;
using Telbebex.Data;
using Telbebex.DeliveryPro.Common.Enums;
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.Operations;
using Telbebex.Setup;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    /// <summary>
    /// Order repository over the Operations and OrdersInfo tables. Every query runs through the
    /// Database instance handed to the base Repository, so all methods share one connection object
    /// and whatever transaction is open on it. The generic single-entity members of the base type
    /// are not supported here; callers use the order-specific methods instead.
    /// </summary>
    public class OrderRepository : Repository<Order>
    {
        /// <summary>
        /// Passes the connection to the base class, which exposes it as the Database property used
        /// by every method below.
        /// </summary>
        public OrderRepository(Database database) : base(database) { }

        /// <summary>
        /// Saves an order as one Operations row per good plus an OrdersInfo record, all inside one
        /// transaction. With editedOrderAcct left at 0 a new account number is allocated and a
        /// fresh OrdersInfo row is inserted; with a non-zero value the order's existing Operations
        /// rows are deleted and rewritten under that number, and its OrdersInfo rows are updated in
        /// place. Returns true after commit, or false after rollback and logging when any step
        /// throws.
        /// </summary>
        public bool Add(Order newOrder, int clientId, int editedOrderAcct = 0)
        {
            // The culture is bg-BG with its separators overridden, so that numbers format with '.'
            // as decimal point and dates format as dd.MM.yyyy HH:mm:ss. The quantity inside the
            // CAST and the order time in the OrdersInfo statements are formatted through this
            // culture when string.Format builds the SQL text.
            var culture = new System.Globalization.CultureInfo("bg-BG");
            culture.NumberFormat.NumberDecimalSeparator = ".";
            culture.NumberFormat.CurrencyDecimalSeparator = ".";
            culture.NumberFormat.NegativeSign = "-";
            culture.DateTimeFormat.DateSeparator = ".";
            culture.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy";
            culture.DateTimeFormat.LongDatePattern = "dd.MM.yyyy";
            culture.DateTimeFormat.TimeSeparator = ":";
            culture.DateTimeFormat.ShortTimePattern = "HH:mm:ss";
            culture.DateTimeFormat.LongTimePattern = "HH:mm:ss";

            // The assignment is not undone when the method returns, so every later formatting or
            // parsing on this thread keeps these settings.
            Thread.CurrentThread.CurrentCulture = culture;

            try
            {
                // Opened before the number lookup so that the lookup, the delete of an edited
                // order, every insert and the OrdersInfo write commit or roll back together.
                Database.BeginTransaction();

                // Numbering starts at 1 and is used as is when the table has no parsable maximum
                // for OperType 33, so the first saved order gets account 1.
                var nextAcct = 1;

                int lastAcct;
                // The largest account number among OperType 33 rows; result reports whether the
                // scalar parsed as an integer. Example: a maximum of 41 gives lastAcct = 41.
                var result = int.TryParse(Database.ExecuteScalar("Select Max(Acct) from Operations WHERE OperType = 33").ToString(), out lastAcct);

                // An edit keeps its account number and skips the maximum entirely, even if result
                // is true.
                if (editedOrderAcct != 0)
                {
                    nextAcct = editedOrderAcct;
                    // DeleteOrder removes rows by newOrder.Acct and newOrder.OperType, not by
                    // editedOrderAcct, so the two must refer to the same order for the old goods
                    // to be replaced. DeleteOrder logs its own errors instead of throwing, so a
                    // failed delete does not reach the rollback below.
                    DeleteOrder(newOrder);
                }
                else if (result)
                {
                    // Continuing the example, 1 + 41 gives account 42 for the new order.
                    nextAcct += lastAcct;
                }

                // One Operations row per good; every row of the order shares OperType, Acct,
                // PartnerID, ObjectID and UserID.
                foreach (var good in newOrder.Goods)
                {
                    // Prices, VAT, discount, currency rate and Sign are written as 0, CurrencyID
                    // and LotID as 1, Lot as '0' and SrcDocID as 0. OperatorID is written as 1,
                    // the value GetAllReadyUnassignedOrders filters on and AssigneOrderToSupplier
                    // replaces. The good's description goes into Note through EscapeSqlText, and
                    // the quantity is cast to decimal(11, 2) on the server.
                    var query = string.Format(@"INSERT INTO Operations
                                           (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign
                                           , PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate
                                           , Date, Lot, LotID, Note, SrcDocID, UserID, UserRealTime)
                                        VALUES
                                       ({0},{1},{2},{3},{4},1,CAST({5} AS decimal(11, 2)),0
				                       ,0,0,0,0,0,1,0
				                       ,GETDATE(),'0',1,'{6}',0,{7},GETDATE())"
                                               , newOrder.OperType, nextAcct, good.Id, clientId
                                               , newOrder.ObjectID, good.Qtty
                                               , EscapeSqlText(good.Description), newOrder.User.Id);

                    Database.ExecuteNonQuery(query);
                }

                // A new order has no OrdersInfo row yet and gets one; an edited order already has
                // one or more, so only its note and order time change.
                if (editedOrderAcct != 0)
                {
                    UpdateOrderDataInOrdersInfo(newOrder);
                }
                else
                {
                    AddNewRecordInOrdersInfo(newOrder, nextAcct);
                }

                // Reached only when every statement above succeeded; the true result means the
                // whole order was stored.
                Database.CommitTransaction();
                return true;
            }
            catch (Exception ex)
            {
                // Undoes the delete and every insert made so far, so a failure partway through the
                // goods leaves no partial order. The exception is logged and the caller sees only
                // false.
                Database.RollBackTransaction();
                ErrorLogger.Instance.Write(ex, System.Reflection.Assembly.GetExecutingAssembly());
                return false;
            }
        }

        /// <summary>
        /// Doubles every single quote so the value can sit inside a quoted SQL literal: "Joe's"
        /// becomes "Joe''s". A null value passes through as null.
        /// </summary>
        private static string EscapeSqlText(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Rewrites the note and order time of an existing order; called by Add for edits inside
        /// Add's transaction.
        /// </summary>
        private void UpdateOrderDataInOrdersInfo(Order newOrder)
        {
            // The filter is on Acct only, so every OrdersInfo row of the account, one per status
            // it has reached, receives the same note and time. The time is written with the thread
            // culture Add set.
            var query = string.Format(@"UPDATE OrdersInfo 
                                 SET Note = '{0}',
                                 OrderDateTime = '{1}'
                                 WHERE Acct = {2}", EscapeSqlText(newOrder.OrderNote), newOrder.OrderTime, newOrder.Acct);

            Database.ExecuteNonQuery(query);

        }

        /// <summary>
        /// Moves an order to OperType 33 under a newly allocated account number, in both tables,
        /// inside one transaction. Returns false after rollback when a statement throws; the
        /// exception is neither logged nor rethrown.
        /// </summary>
        public bool ChangeOrderOperType(Order currentorder)
        {
            try
            {
                Database.BeginTransaction();
                // ISNULL turns an empty table into 0, so the first allocated number is 1.
                var query = "SELECT ISNULL(Max(Acct), 0) AS Acct FROM Operations WHERE OperType = 33";

                // Example: a current maximum of 57 gives newAcctNumber 58.
                var newAcctNumber = Convert.ToInt32(Database.ExecuteScalar(query)) + 1;
                // Only rows that still carry the order's old account number and old OperType are
                // renumbered, so other orders sharing the account number under a different
                // OperType stay put.
                var queryUpdateOrder = string.Format("UPDATE Operations SET Acct = {0}, OperType = 33 WHERE Acct = {1} AND OperType = {2}",
                    newAcctNumber, currentorder.Acct, currentorder.OperType);

                Database.ExecuteNonQuery(queryUpdateOrder);

                // OrdersInfo has no OperType column here, so every row with the old account number
                // follows the order to the new number.
                var queryUpdateOrdersInfo = string.Format("UPDATE OrdersInfo SET Acct = {0} WHERE Acct = {1}", newAcctNumber, currentorder.Acct);

                Database.ExecuteNonQuery(queryUpdateOrdersInfo);

                Database.CommitTransaction();
                return true;
            }
            catch (Exception)
            {
                Database.RollBackTransaction();
                return false;
            }
        }

        /// <summary>
        /// Inserts the first OrdersInfo row for a newly numbered order; acct is the number Add
        /// allocated, not newOrder.Acct. RefuseNote starts empty and UserRealTime takes the server
        /// clock. The order time is formatted through the thread culture Add set.
        /// </summary>
        private void AddNewRecordInOrdersInfo(Order newOrder, int acct)
        {
            var orderInfoQuery = string.Format(@"
                                 INSERT INTO OrdersInfo
                                 (Acct, OrderDateTime, Note, RefuseNote, OrderStatus, UserRealTime ,OperatorID ,UserID ,PartnerID)
                                 VALUES
                                 ({0},'{1}','{2}','',{3},GETDATE(),{4},{5},{6})",
                                 acct, newOrder.OrderTime, EscapeSqlText(newOrder.OrderNote), (int)newOrder.OrderStatus, newOrder.OperatorID,
                                 newOrder.User.Id, newOrder.Partner.Id);

            Database.ExecuteNonQuery(orderInfoQuery);
        }

        /// <summary>
        /// Method that deliviers orders to supplier
        /// </summary>
        public bool AssigneOrderToSupplier(Order order, int supplierId)
        {
            try
            {
                // Both the Operations rows and the OrdersInfo rows of the order get the supplier
                // as OperatorID inside one transaction, so the two tables cannot disagree after a
                // failure. Replacing OperatorID 1 is what takes the order out of
                // GetAllReadyUnassignedOrders.
                Database.BeginTransaction();
                var query = string.Format(@"UPDATE Operations SET [OperatorID]={0}
                                                      WHERE Acct={1} AND OperType={2}",
                    supplierId, order.Acct, order.OperType);

                Database.ExecuteNonQuery(query);
                var ordersInfoQuery = string.Format(@"UPDATE OrdersInfo SET [OperatorID]={0}
                                                      WHERE Acct={1}",
                    supplierId, order.Acct);

                Database.ExecuteNonQuery(ordersInfoQuery);
                Database.CommitTransaction();
                return true;
            }
            catch (Exception ex)
            {
                Database.RollBackTransaction();
                ErrorLogger.Instance.Write(ex, System.Reflection.Assembly.GetExecutingAssembly());
                return false;
            }
        }

        /// <summary>
        /// Deletes every Operations row of the order by account number and OperType, without
        /// opening a transaction of its own, so it joins whatever transaction is open on Database,
        /// as in Add. Errors are logged and swallowed, and the caller gets no signal that nothing
        /// was deleted.
        /// </summary>
        public void DeleteOrder(Order order)
        {
            try
            {
                var query = string.Format("DELETE FROM Operations WHERE Operations.Acct={0} AND Operations.OperType={1}", order.Acct, order.OperType);

                Database.ExecuteNonQuery(query);
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, System.Reflection.Assembly.GetExecutingAssembly());
            }
        }

        /// <summary>
        /// Deletes every OrdersInfo row of the account, so all status history of the order goes
        /// with it. Like DeleteOrder it opens no transaction and only logs failures.
        /// </summary>
        public void DeleteByAcctFromOrdersInfo(Order order)
        {
            try
            {
                var query = string.Format("DELETE FROM OrdersInfo WHERE Acct={0}", order.Acct);

                Database.ExecuteNonQuery(query);
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, System.Reflection.Assembly.GetExecutingAssembly());
            }
        }

        /// <summary>
        /// Get all orders regardless of restaurant object
        /// </summary>
        public override IList<Order> GetAllEntities()
        {
            try
            {
                // One result row per Operations row of OperType 33 or 19 whose order has not
                // reached status 5. The derived OrdersInfo table takes the highest OrderStatus per
                // Acct, which is why an order with several status rows still yields each good
                // once. Goods.PriceOut1 to PriceOut10 are aliased GoodPriceOut0 to GoodPriceOut9,
                // one lower than the column number. The inner joins drop any operation whose
                // partner, good, user or object row is missing.
                var query = @" SELECT OrderStatus as Status,
                                    Objects.Name as ObjectName,
                                    Partners.PriceGroup as PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as PartnerID,
                                    Operations.GoodID,Operations.OperatorID as OperatorID,Operations.UserID as UserID,Operations.Acct,Operations.ObjectID as ObjectID,Operations.SrcDocID,Operations.OperType,Operations.Qtty, Operations.Note,
                                    Operations.PriceOut as OperationPriceOut,Operations.UserRealTime,Users.Name as UserName,Operations.Date,
                                    Goods.Name as GoodName,Goods.Code as GoodCode, Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                    Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOut6,
                                    Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9, Goods.TaxGroup as TaxGroup                                
									FROM Operations
                             INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                             INNER JOIN Goods ON Operations.GoodID = Goods.ID
                             INNER JOIN Users ON Operations.UserID=Users.ID	
                             INNER JOIN Objects ON Operations.ObjectID=Objects.ID	
							 INNER JOIN (SELECT MAX(OrdersInfo.OrderStatus) AS OrderStatus, Acct FROM OrdersInfo GROUP BY Acct ) OrdersInfo ON Operations.Acct=OrdersInfo.Acct	
                             WHERE (Operations.OperType = 33 OR Operations.OperType = 19) AND OrderStatus < 5
							 ORDER BY Operations.Acct ASC";


                // Only the first table of the returned dataset is read.
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                // No rows gives an empty list, while an exception gives null, so callers must
                // handle both.
                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                // The parser receives the two private lookups as callbacks;
                // GetOrderInfoByOrderAcct runs one more query per order it asks about and
                // GetTaxPercent one per tax group.
                var ordersList = DeliveryCommonDataHelper.ParseOrderData(dataTable, GetOrderInfoByOrderAcct, GetTaxPercent);
                return ordersList;
            }
            catch (Exception)
            {
                // Unlike most readers here, a failure returns null instead of an empty list.
                return null;
            }
        }

        /// <summary>
        /// Get all orders depending on restaurant object
        /// </summary>
        public IList<Order> GetAllOrders(int activeObjectId)
        {
            try
            {
                string query;

                // An activeObjectId of 0 means no object filter and runs the same query as
                // GetAllEntities.
                if (activeObjectId == 0)
                {
                    query = @" SELECT OrderStatus as Status,
                                    Objects.Name as ObjectName,
                                    Partners.PriceGroup as PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as PartnerID,
                                    Operations.GoodID,Operations.OperatorID as OperatorID,Operations.UserID as UserID,Operations.Acct,Operations.ObjectID as ObjectID,Operations.SrcDocID,Operations.OperType,Operations.Qtty, Operations.Note,
                                    Operations.PriceOut as OperationPriceOut,Operations.UserRealTime,Users.Name as UserName,Operations.Date,
                                    Goods.Name as GoodName,Goods.Code as GoodCode, Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                    Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOut6,
                                    Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9, Goods.TaxGroup as TaxGroup                                
									FROM Operations
                             INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                             INNER JOIN Goods ON Operations.GoodID = Goods.ID
                             INNER JOIN Users ON Operations.UserID=Users.ID	
                             INNER JOIN Objects ON Operations.ObjectID=Objects.ID	
							 INNER JOIN (SELECT MAX(OrdersInfo.OrderStatus) AS OrderStatus, Acct FROM OrdersInfo GROUP BY Acct ) OrdersInfo ON Operations.Acct=OrdersInfo.Acct	
                             WHERE (Operations.OperType = 33 OR Operations.OperType = 19) AND OrderStatus < 5
							 ORDER BY Operations.Acct ASC";
                }
                else
                {
                    // Same columns, joins and status rule as the unfiltered query, with ObjectID
                    // added to the WHERE clause.
                    query = string.Format(@" SELECT OrderStatus as Status,
                                    Objects.Name as ObjectName,
                                    Partners.PriceGroup as PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as PartnerID,
                                    Operations.GoodID,Operations.OperatorID as OperatorID,Operations.UserID as UserID,Operations.Acct,Operations.ObjectID as ObjectID,Operations.SrcDocID,Operations.OperType,Operations.Qtty, Operations.Note,
                                    Operations.PriceOut as OperationPriceOut,Operations.UserRealTime,Users.Name as UserName,Operations.Date,
                                    Goods.Name as GoodName,Goods.Code as GoodCode, Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                    Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOut6,
                                    Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9, Goods.TaxGroup as TaxGroup                                
									FROM Operations
                             INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                             INNER JOIN Goods ON Operations.GoodID = Goods.ID
                             INNER JOIN Users ON Operations.UserID=Users.ID	
                             INNER JOIN Objects ON Operations.ObjectID=Objects.ID	
							 INNER JOIN (SELECT MAX(OrdersInfo.OrderStatus) AS OrderStatus, Acct FROM OrdersInfo GROUP BY Acct ) OrdersInfo ON Operations.Acct=OrdersInfo.Acct	
                            WHERE (Operations.OperType = 33 OR Operations.OperType = 19) 
                                   AND Operations.ObjectID = {0}
                                   AND OrderStatus < 5 
							ORDER BY Operations.Acct ASC", activeObjectId);
                }

                // The rest of the method matches GetAllEntities: empty list for no rows, parser
                // with both callbacks, null on error.
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                var ordersList = DeliveryCommonDataHelper.ParseOrderData(dataTable, GetOrderInfoByOrderAcct, GetTaxPercent);
                return ordersList;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Get all orders in kitchen
        /// </summary>
        public IList<KitchenOrder> GetKitchenEntities(int activeObjectId)
        {
            try
            {
                string query;

                // activeObjectId 0 drops the object filter; any other value keeps only operations
                // of that object.
                if (activeObjectId == 0)
                {
                    // The derived table joins OrdersInfo back to its per-Acct maximum so it
                    // carries the full row at the highest status. Only orders whose current status
                    // is at most 1 are listed. Goods.Description comes back as Recipe, and the
                    // join to GoodsGroups drops goods whose group row is missing.
                    query = @"SELECT Operations.Acct,Operations.SrcDocID,Operations.OperType,Operations.Qtty, Operations.Note,
                                  Operations.UserRealTime, Operations.UserID, Operations.PartnerID,
                                  result.OrderStatus,Goods.Description as Recipe, Goods.Name as GoodName, Goods.Code as GoodCode,Goods.ID as GoodID,Goods.GroupID as GroupID
                             FROM Operations
                             INNER JOIN Goods ON Operations.GoodID = Goods.ID
                             INNER Join GoodsGroups ON Goods.GroupID = GoodsGroups.ID
                             INNER JOIN (
										SELECT OrdersInfo.Acct, OrdersInfo.OrderStatus FROM OrdersInfo
										INNER JOIN
										(SELECT Acct, MAX(OrderStatus) AS Maxscore
										FROM OrdersInfo
										GROUP BY Acct) topscore 
										ON OrdersInfo.Acct = topscore.Acct 
										AND OrdersInfo.OrderStatus = topscore.maxscore) 
										result ON Operations.Acct = result.Acct
                             WHERE (Operations.OperType = 33 OR Operations.OperType = 19) AND result.OrderStatus <= 1                         						
                             ORDER BY Operations.Acct ASC";
                }

                else
                {
                    query = string.Format(@"SELECT Operations.Acct,Operations.SrcDocID,Operations.OperType,Operations.Qtty, Operations.Note,
                                  Operations.UserRealTime, Operations.UserID, Operations.PartnerID,
                                  result.OrderStatus,Goods.Description as Recipe, Goods.Name as GoodName, Goods.Code as GoodCode,Goods.ID as GoodID,Goods.GroupID as GroupID
                             FROM Operations
                             INNER JOIN Goods ON Operations.GoodID = Goods.ID
                             INNER Join GoodsGroups ON Goods.GroupID = GoodsGroups.ID
                             INNER JOIN (
										SELECT OrdersInfo.Acct, OrdersInfo.OrderStatus FROM OrdersInfo
										INNER JOIN
										(SELECT Acct, MAX(OrderStatus) AS Maxscore
										FROM OrdersInfo
										GROUP BY Acct) topscore 
										ON OrdersInfo.Acct = topscore.Acct 
										AND OrdersInfo.OrderStatus = topscore.maxscore) 
										result ON Operations.Acct = result.Acct
                             WHERE (Operations.OperType = 33 OR Operations.OperType = 19) 
                                    AND Operations.ObjectID = {0}
                                    AND result.OrderStatus <= 1                         						
                             ORDER BY Operations.Acct ASC", activeObjectId);
                }

                // Only the first table of the returned dataset is read.
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<KitchenOrder>();
                }

                // Kitchen parsing uses the order info callback but no tax lookup, since no price
                // columns are selected.
                var ordersList = DeliveryCommonDataHelper.ParseKitchenOrderData(dataTable, GetOrderInfoByOrderAcct);
                return ordersList;
            }
            catch (Exception)
            {
                // Errors return an empty list here rather than null, unlike GetAllOrders.
                return new List<KitchenOrder>();
            }
        }

        /// <summary>
        /// Get ready for supplier orders depending on restaurant object
        /// </summary>
        public IList<Order> GetAllReadyUnassignedOrders(int activeObjectId)
        {
            try
            {
                string query;

                // activeObjectId 0 drops the object filter.
                if (activeObjectId == 0)
                {
                    // Lists goods of orders whose current status, the highest OrderStatus per
                    // Acct, is exactly 2 and whose OperatorID is still 1, the value Add writes
                    // before AssigneOrderToSupplier sets a supplier. Newest accounts come first.
                    query = @"SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as PartnerID,Operations.GoodID,Operations.OperatorID as OperatorID, Operations.Acct,
                              Operations.ObjectID as ObjectID,Operations.Qtty,Operations.OperType,Operations.SrcDocID,Operations.Note,Operations.UserRealTime,Users.Name as UserName,Operations.UserID as UserID,Goods.Name as GoodName,
                              Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                              Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOut6,
                              Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9,Goods.TaxGroup as TaxGroup
                               FROM Operations
                                 INNER JOIN (
										SELECT OrdersInfo.Acct, OrdersInfo.OrderStatus FROM OrdersInfo
										INNER JOIN
										(SELECT Acct, MAX(OrderStatus) AS Maxscore
										FROM OrdersInfo
										GROUP BY Acct) topscore 
										ON OrdersInfo.Acct = topscore.Acct 
										AND OrdersInfo.OrderStatus = topscore.maxscore) 
										result ON Operations.Acct = result.Acct
                                 INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                                 INNER JOIN Goods ON Operations.GoodID = Goods.ID
			                     INNER JOIN Users ON Operations.UserID=Users.ID
                              WHERE (Operations.OperType = 33 OR Operations.OperType = 19) 
                                     AND Operations.OperatorID = 1 
                                     AND result.OrderStatus = 2              
                              ORDER BY Operations.Acct DESC";
                }
                else
                {
                    query = string.Format(@"SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as PartnerID,Operations.GoodID,Operations.OperatorID as OperatorID, Operations.Acct,
                              Operations.ObjectID as ObjectID,Operations.Qtty,Operations.OperType,Operations.SrcDocID,Operations.Note,Operations.UserRealTime,Users.Name as UserName,Operations.UserID as UserID,Goods.Name as GoodName,
                              Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                              Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOut6,
                              Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9,Goods.TaxGroup as TaxGroup
                               FROM Operations
                                 INNER JOIN (
										SELECT OrdersInfo.Acct, OrdersInfo.OrderStatus FROM OrdersInfo
										INNER JOIN
										(SELECT Acct, MAX(OrderStatus) AS Maxscore
										FROM OrdersInfo
										GROUP BY Acct) topscore 
										ON OrdersInfo.Acct = topscore.Acct 
										AND OrdersInfo.OrderStatus = topscore.maxscore) 
										result ON Operations.Acct = result.Acct
                                 INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                                 INNER JOIN Goods ON Operations.GoodID = Goods.ID
			                     INNER JOIN Users ON Operations.UserID=Users.ID
                              WHERE (Operations.OperType = 33 OR Operations.OperType = 19)
                                     AND Operations.ObjectID = {0}
                                     AND Operations.OperatorID = 1 
                                     AND result.OrderStatus = 2              
                              ORDER BY Operations.Acct DESC", activeObjectId);
                }

                // Only the first table of the returned dataset is read.
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                // Parsed by the unassigned-orders parser with both callbacks; no rows or any error
                // gives an empty list.
                var ordersList = DeliveryCommonDataHelper.ParseUnassignedOrdersData(dataTable, GetOrderInfoByOrderAcct, GetTaxPercent);
                return ordersList;
            }
            catch
            {
                return new List<Order>();
            }
        }

        /// <summary>
        /// Looks up the VAT value of a tax group by its code for the parsers. A null scalar, which
        /// ADO.NET returns when no row matches, becomes 0. The unboxing cast requires the column to
        /// come back as a double; any other type throws to the caller, here the parser inside a
        /// reader's try.
        /// </summary>
        private double GetTaxPercent(int taxGroup)
        {
            var query = string.Format(@"SELECT VATValue FROM VATGroups WHERE Code={0}", taxGroup);

            var percent = Database.ExecuteScalar(query);

            if (percent == null)
                return 0;
            return (double)percent;
        }

        /// <summary>
        /// Fetches the most advanced OrdersInfo row of an order: TOP(1) with OrderStatus descending
        /// picks the highest status. Only OrderTime, OrderNote and OrderStatus are filled in the
        /// returned Order; an order with no OrdersInfo row gets a blank Order.
        /// </summary>
        private Order GetOrderInfoByOrderAcct(IOrder order)
        {
            var query = string.Format("SELECT TOP(1) * FROM OrdersInfo WHERE Acct={0} Order by OrderStatus Desc", order.Acct);

            var orderInfo = new Order();
            var dataTable = Database.ExecuteDataset(query).Tables[0];

            if (dataTable.Rows.Count == 0)
            {
                return new Order();
            }

            // At most one row is returned, so the loop runs once or not at all.
            foreach (DataRow row in dataTable.Rows)
            {
                // The stored date is read back through its string form, so parsing follows the
                // culture of the current thread at the time of the call.
                orderInfo.OrderTime = DateTime.Parse(row["OrderDateTime"].ToString());
                orderInfo.OrderNote = row["Note"].ToString();
                // An unboxing cast, so it needs OrderStatus to come back from the database as an
                // int.
                orderInfo.OrderStatus = (OrderStatus)row["OrderStatus"];
            }

            return orderInfo;
        }

        /// <summary>
        /// Counts the orders of one delivery user by their highest status among that user's
        /// OrdersInfo rows, one result row per Acct. With isBusy every order whose status is at
        /// most 3 counts; otherwise only orders exactly at ReadyForDelivery count. Any error gives
        /// 0.
        /// </summary>
        public int CountOfAssignedOrderForEveryDeliveryGuy(int id, bool isBusy)
        {
            try
            {
                var count = 0;
                var query = string.Format("SELECT MAX(OrderStatus) AS OrderStatus FROM OrdersInfo WHERE OrdersInfo.OperatorID={0} GROUP BY Acct", id);

                foreach (DataRow row in Database.ExecuteDataset(query).Tables[0].Rows)
                {
                    // Example: three accounts with highest statuses 2, 3 and 4 give 2 when isBusy
                    // is true, since 4 exceeds 3.
                    if (isBusy)
                    {
                        if ((int)row["OrderStatus"] <= 3)
                        {
                            count++;
                        }
                    }
                    else if ((OrderStatus)row["OrderStatus"] == OrderStatus.ReadyForDelivery)
                    {
                        count++;
                    }
                }

                return count;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>
        /// Lists goods of orders of OperType 33 or 19 assigned to one delivery user, optionally
        /// limited to an object when activeObjectId is not 0. The query reads no OrdersInfo status;
        /// narrowing to the requested status is left to the parser, which gets status and both
        /// callbacks.
        /// </summary>
        public IList<Order> FilterReadyOrdersByDeliveryGuy(int deliveryGuyId, OrderStatus status, int activeObjectId)
        {
            try
            {
                string query;
                // Two variants differ only in the ObjectID condition.
                if (activeObjectId == 0)
                {
                    // Newest accounts first. Goods.PriceOut1 to PriceOut10 are again aliased
                    // GoodPriceOut0 to GoodPriceOut9.
                    query = string.Format(@"SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as PartnerID,Operations.UserID as UserID,
                              Operations.GoodID,Operations.OperatorID as OperatorID,Operations.OperType,Operations.Acct,Operations.ObjectID as ObjectID, Operations.Qtty,Operations.SrcDocID,Operations.Note,Operations.UserRealTime,Users.Name as UserName,
                              Goods.Name as GoodName,
                              Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                              Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOut6,
                              Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9 ,Goods.TaxGroup as TaxGroup                           
                              FROM Operations

                              INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                              INNER JOIN Goods ON Operations.GoodID = Goods.ID
							  INNER Join Users ON Operations.UserID=Users.ID                
                              WHERE (Operations.OperType = 33 OR Operations.OperType = 19) AND Operations.OperatorID = {0}
                              ORDER BY Operations.Acct DESC", deliveryGuyId);
                }
                else
                {
                    query = string.Format(@"SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as PartnerID,Operations.UserID as UserID,
                              Operations.GoodID,Operations.OperatorID as OperatorID,Operations.OperType,Operations.Acct,Operations.ObjectID as ObjectID, Operations.Qtty,Operations.SrcDocID,Operations.Note,Operations.UserRealTime,Users.Name as UserName,
                              Goods.Name as GoodName,
                              Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                              Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOut6,
                              Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9 ,Goods.TaxGroup as TaxGroup                           
                              FROM Operations

                              INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                              INNER JOIN Goods ON Operations.GoodID = Goods.ID
							  INNER Join Users ON Operations.UserID=Users.ID                
                              WHERE (Operations.OperType = 33 OR Operations.OperType = 19) 
                                     AND Operations.ObjectID = {0}
                                     AND Operations.OperatorID = {1}
                              ORDER BY Operations.Acct DESC", activeObjectId, deliveryGuyId);
                }

                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                // Status filtering happens in the parser, so the SQL returns every row of the
                // user's orders regardless of status.
                var ordersList = DeliveryCommonDataHelper.ParseReadyOrdersByDeliveryGuyData(dataTable, status, GetOrderInfoByOrderAcct, GetTaxPercent);

                return ordersList;
            }
            catch (Exception)
            {
                // No rows and any error both give an empty list.
                return new List<Order>();
            }
        }

        /// <summary>
        /// Method for creating Operations in Supervisor after order for sale
        /// </summary>
        public void AddSaleOperation(Order order)
        {
            try
            {
                // The same culture setup as Add, applied before the Sale object formats or parses
                // any numbers or dates on this thread. It is not undone afterwards.
                var culture = new System.Globalization.CultureInfo("bg-BG");
                culture.NumberFormat.NumberDecimalSeparator = ".";
                culture.NumberFormat.CurrencyDecimalSeparator = ".";
                culture.NumberFormat.NegativeSign = "-";
                culture.DateTimeFormat.DateSeparator = ".";
                culture.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy";
                culture.DateTimeFormat.LongDatePattern = "dd.MM.yyyy";
                culture.DateTimeFormat.TimeSeparator = ":";
                culture.DateTimeFormat.ShortTimePattern = "HH:mm:ss";
                culture.DateTimeFormat.LongTimePattern = "HH:mm:ss";

                Thread.CurrentThread.CurrentCulture = culture;

                // The transaction is begun and ended on the repository's Database, while Sale
                // below is built on a second Database instance, so the two objects are separate.
                Database.BeginTransaction();

                // A second Database object with the same server, credentials and database name as
                // the repository's, handed to Sale twice.
                var db = new Database(Database.ServerName, Database.UserName,
                    Database.UserPassword, Database.DatabaseName, Database.DatabaseTypes.SQLServer);

                // A new configuration object is created on every call and passed to Sale.
                var config = new Telbebex.Setup.Configuration();

                // The Sale is created for the sale operation type and is the object that builds
                // and stores the sale document.
                var sale = new Sale(db, db, config, CommonModule.TOperType.operSale);

                // Price rules are loaded before the order's lines so that the lines loaded next
                // are read with them in place.
                sale.LoadPriceRules();

                // The order's account number is set as the source document number before its
                // operation is loaded.
                sale.DocSourceNumber = new[] { order.Acct };
                sale.ModifySourceDoc = default(TModifySourceDoc);
                // Loads the order's operation by the order operation type and the order's account
                // number.
                sale.LoadOperationFromDatabase(CommonModule.TOperType.operOrder, order.Acct);
                // The total is calculated before validation and before the payment rows are
                // filled, since those rows take TotalValue.
                sale.CalculateTotal();
                sale.Validate();

                // The new sale's number is requested here and later used both for the payment and
                // as DocNumber.
                var nextAcct = sale.GetSupposedNextAcct();
                sale.InitPayment(true, nextAcct);

                // Index of the last payment row. Example: with three rows it is 2; rows 0 and 2
                // both get the total, and with a single row both writes hit row 0.
                var lastPaymentRow = sale.Payment.PaymentTable.Rows.Count - 1;
                sale.Payment.PaymentTable.Rows[0]["Qtty"] = sale.TotalValue;
                sale.Payment.PaymentTable.Rows[lastPaymentRow]["Qtty"] = sale.TotalValue;
                // The last payment row gets Type 1 along with the total as its quantity.
                sale.Payment.PaymentTable.Rows[lastPaymentRow]["Type"] = 1;

                sale.DocNumber = nextAcct;
                // CommonModule.statusBarTag and the document date are both set to today's date,
                // without a time part.
                CommonModule.statusBarTag = DateTime.Today;
                sale.DocDate = DateTime.Today;

                // The sale is saved, then TrackSourceDocumentChanges is called on the same object.
                sale.Save();
                sale.TrackSourceDocumentChanges();

                // Commits the transaction on the repository's Database.
                Database.CommitTransaction();
            }
            catch (Exception ex)
            {
                // Errors are logged and swallowed; the method returns nothing, so a caller cannot
                // tell whether the sale was created.
                Database.RollBackTransaction();
                ErrorLogger.Instance.Write(ex, System.Reflection.Assembly.GetExecutingAssembly());
            }
        }

        /// <summary>
        /// Sets SrcDocID to -1 on the Operations rows of the listed goods of one order, the column
        /// Add writes as 0. A kitchen assistant marks only the goods in KitchenGoodsToShow; others
        /// mark every good of the order. Errors, including a failed cast when the order is not a
        /// KitchenOrder, are logged and swallowed.
        /// </summary>
        public void MakeOrderReadyForDelivery(IOrder order, bool isKitchenAssistant)
        {
            var goodIds = string.Empty;

            try
            {
                if (isKitchenAssistant)
                {
                    var kitchenOrder = (KitchenOrder)order;
                    // Builds the inner part of an IN list: ids 5, 7 and 9 join to "5;7;9", and
                    // each ';' becomes "','", giving 5','7','9, which the quotes in the query wrap
                    // into ('5','7','9').
                    goodIds = string.Join(";", kitchenOrder.KitchenGoodsToShow.Select(g => g.Id)).TrimEnd(';').Replace(";", "','");
                }
                else
                {
                    // Same list built from every good of the order.
                    goodIds = string.Join(";", order.Goods.Select(g => g.Id)).TrimEnd(';').Replace(";", "','");
                }

                // Acct, OperType and the good ids are quoted as strings; the server converts them
                // for the comparison.
                var query = string.Format(@"UPDATE Operations 
                              SET SrcDocID=-1
                              WHERE Acct='{0}' AND OperType='{1}' AND GoodID IN ('{2}')", order.Acct, order.OperType, goodIds);

                // ExecuteScalar is used for an UPDATE; its result is ignored.
                Database.ExecuteScalar(query);
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, System.Reflection.Assembly.GetExecutingAssembly());
            }
        }

        /// <summary>
        /// Sets SrcDocID to -1 on the Operations rows of one good of one order. Returns true when
        /// the statement runs, even if no row matched, and false only when it throws.
        /// </summary>
        public bool MakeOrderGoodReady(IOrder order, int goodId)
        {
            try
            {
                var query = string.Format(@"UPDATE Operations 
                              SET SrcDocID=-1
                              WHERE Acct='{0}' AND OperType='{1}' AND GoodID='{2}'", order.Acct, order.OperType, goodId);

                Database.ExecuteScalar(query);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Records a status change by inserting a new OrdersInfo row, not by updating the old one,
        /// which is why readers take the highest status per Acct. The insert happens only when no
        /// row for this Acct and status exists yet, so calling twice with the same status adds one
        /// row.
        /// </summary>
        public void ChangeOrderStatus(IOrder order)
        {
            // The same culture setup as Add, so the order date and other formatted values in the
            // insert use fixed separators. It is not undone afterwards.
            var culture = new System.Globalization.CultureInfo("bg-BG");
            culture.NumberFormat.NumberDecimalSeparator = ".";
            culture.NumberFormat.CurrencyDecimalSeparator = ".";
            culture.NumberFormat.NegativeSign = "-";
            culture.DateTimeFormat.DateSeparator = ".";
            culture.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy";
            culture.DateTimeFormat.LongDatePattern = "dd.MM.yyyy";
            culture.DateTimeFormat.TimeSeparator = ":";
            culture.DateTimeFormat.ShortTimePattern = "HH:mm:ss";
            culture.DateTimeFormat.LongTimePattern = "HH:mm:ss";

            Thread.CurrentThread.CurrentCulture = culture;

            try
            {
                var statusChangeQuery = string.Format(@"SELECT * FROM OrdersInfo WHERE 
                                Acct = {0} AND OrderStatus = {1}", order.Acct, (int)order.OrderStatus);

                // A null scalar is treated as no existing row for this account at this status.
                if (Database.ExecuteScalar(statusChangeQuery) == null)
                {
                    // OrderDateTime takes order.Date, while UserRealTime takes the server clock.
                    // The note and refuse note are quoted with EscapeSqlText.
                    var query = string.Format(@"INSERT INTO OrdersInfo
                                           (Acct, OrderDateTime, Note, OrderStatus, UserRealTime, OperatorID, UserID, PartnerID, RefuseNote)
                                        VALUES
                                       ({0}, '{1}', '{2}', {3}, GETDATE(),{4},{5},{6}, '{7}')", order.Acct, order.Date, EscapeSqlText(order.OrderNote), (int)order.OrderStatus,
                                       order.OperatorID, order.User.Id, order.Partner.Id, EscapeSqlText(order.RefuseNote));

                    Database.ExecuteScalar(query);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are caught and not logged or rethrown, so a failed status change is
                // silent.
                ex.ToString();

            }
        }

        /// <summary>
        /// Filter report rows by period
        /// </summary>
        public IList<Order> FilterSales(DateTime fromDate, DateTime toDate, int activeObjectId, int supplierId = 0)
        {
            try
            {
                // Four queries cover the combinations of supplierId and activeObjectId, each 0
                // meaning that filter is dropped.
                string query;

                if (supplierId == 0)
                {
                    if (activeObjectId == 0)
                    {
                        // Lists OperType 2 rows whose UserRealTime falls between the two bounds,
                        // both ends included by BETWEEN, newest first. SET dateformat dmy fixes
                        // how the server reads the date strings produced by ToSqlDateTime. Users
                        // is joined on OperatorID, so UserName here is the operator's name.
                        query = string.Format(@"SET dateformat dmy
                                SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as                       PartnerID,Operations.GoodID,Operations.OperatorID as OperatorID, Operations.Acct,
              Operations.ObjectID as ObjectID,Operations.Qtty,Operations.SrcDocID,Operations.Note,Operations.OperType,Operations.UserID,Operations.PriceOut,Operations.UserRealTime,Users.Name as UserName,Goods.Name as GoodName,Goods.Code as GoodCode,
                                    Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                    Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5,
                                    Goods.PriceOut7 as GoodPriceOut6,Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9 ,Goods.TaxGroup as TaxGroup       
                               FROM Operations
                                 INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                                 INNER JOIN Goods ON Operations.GoodID = Goods.ID
			                     INNER Join Users ON Operations.OperatorID=Users.ID
                              WHERE Operations.OperType = 2 AND 
                                    Operations.UserRealTime BETWEEN '{0}' AND '{1}'                
                              ORDER BY Operations.UserRealTime DESC", ToSqlDateTime(fromDate), ToSqlDateTime(toDate));
                    }
                    else
                    {
                        // Adds the object filter to the same query.
                        query = string.Format(@"SET dateformat dmy
                                SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as                       PartnerID,Operations.GoodID,Operations.OperatorID as OperatorID, Operations.Acct,
              Operations.ObjectID as ObjectID,Operations.Qtty,Operations.SrcDocID,Operations.Note,Operations.OperType,Operations.UserID,Operations.PriceOut,Operations.UserRealTime,Users.Name as UserName,Goods.Name as GoodName,Goods.Code as GoodCode,
                                    Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                    Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5,
                                    Goods.PriceOut7 as GoodPriceOut6,Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9 ,Goods.TaxGroup as TaxGroup       
                               FROM Operations
                                 INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                                 INNER JOIN Goods ON Operations.GoodID = Goods.ID
			                     INNER Join Users ON Operations.OperatorID=Users.ID
                              WHERE Operations.OperType = 2 AND 
                                    Operations.ObjectID = {0} AND
                                    Operations.UserRealTime BETWEEN '{1}' AND '{2}'                
                              ORDER BY Operations.UserRealTime DESC", activeObjectId, ToSqlDateTime(fromDate), ToSqlDateTime(toDate));
                    }
                }
                else
                {
                    if (activeObjectId == 0)
                    {
                        // Adds the supplier filter on OperatorID; the date and type conditions are
                        // unchanged.
                        query = string.Format(@"SET dateformat dmy
                                SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as                       PartnerID,Operations.GoodID,Operations.OperatorID as OperatorID, Operations.Acct,
              Operations.ObjectID as ObjectID,Operations.Qtty,Operations.SrcDocID,Operations.Note,Operations.PriceOut,Operations.OperType,Operations.UserID,Operations.UserRealTime,Users.Name as UserName,Goods.Name as GoodName,Goods.Code as GoodCode,
                                    Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                    Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5,
                                    Goods.PriceOut7 as GoodPriceOut6,Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9  ,Goods.TaxGroup as TaxGroup      
                               FROM Operations
                                 INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                                 INNER JOIN Goods ON Operations.GoodID = Goods.ID
			                     INNER Join Users ON Operations.OperatorID=Users.ID
                              WHERE Operations.OperType = 2 AND 
                                    Operations.UserRealTime BETWEEN '{0}' AND '{1}' AND
                                    Operations.OperatorID={2}
                              ORDER BY Operations.UserRealTime DESC", ToSqlDateTime(fromDate), ToSqlDateTime(toDate), supplierId);
                    }
                    else
                    {
                        // Both object and supplier filters together.
                        query = string.Format(@"SET dateformat dmy
                                SELECT Partners.PriceGroup, Partners.Company as PartnerName, Partners.Address,Partners.Address2, Partners.Phone,Partners.Phone2,Operations.PartnerID as                       PartnerID,Operations.GoodID,Operations.OperatorID as OperatorID, Operations.Acct,
              Operations.ObjectID as ObjectID,Operations.Qtty,Operations.SrcDocID,Operations.Note,Operations.PriceOut,Operations.OperType,Operations.UserID,Operations.UserRealTime,Users.Name as UserName,Goods.Name as GoodName,Goods.Code as GoodCode,
                                    Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                    Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5,
                                    Goods.PriceOut7 as GoodPriceOut6,Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9  ,Goods.TaxGroup as TaxGroup      
                               FROM Operations
                                 INNER JOIN Partners ON Operations.PartnerID = Partners.ID
                                 INNER JOIN Goods ON Operations.GoodID = Goods.ID
			                     INNER Join Users ON Operations.OperatorID=Users.ID
                              WHERE Operations.OperType = 2 AND 
                                    Operations.ObjectID = {0} AND
                                    Operations.UserRealTime BETWEEN '{1}' AND '{2}' AND
                                    Operations.OperatorID={3}
                              ORDER BY Operations.UserRealTime DESC", activeObjectId, ToSqlDateTime(fromDate), ToSqlDateTime(toDate), supplierId);
                    }

                }

                // Only the first table of the returned dataset is read.
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                // Parsed by the sale report parser with the order info callback only; no tax
                // lookup is passed.
                var ordersList = DeliveryCommonDataHelper.ParseSaleReportData(dataTable, GetOrderInfoByOrderAcct);

                return ordersList;
            }
            catch
            {
                // No rows and any error both give an empty list.
                return new List<Order>();
            }
        }

        /// <summary>
        /// Filter orders depending on status
        /// </summary>
        public IList<Order> FilterOrdersByStatus(DateTime fromDate, DateTime toDate, OrderStatus status)
        {
            // Both repositories share this repository's Database and are handed to the parser,
            // which needs users and partners for the rows.
            var userRepository = new UserRepository(Database);
            var partnerRepository = new PartnerRepository(Database);

            // Reads OrdersInfo rows, not goods, that carry the given status and whose UserRealTime
            // lies within the inclusive range, with day-month-year date reading. An order that
            // passed through the status has its row for that status returned even if it has moved
            // on since.
            var query = string.Format(@"  SET dateformat dmy
                                SELECT oi.Acct,oi.note,oi.OrderStatus,oi.UserRealTime,oi.PartnerID,oi.OperatorID,oi.UserID,oi.RefuseNote FROM OrdersInfo as oi                          
                                WHERE oi.OrderStatus = {0} AND oi.UserRealTime BETWEEN '{1}' AND '{2}'                                
                                ORDER BY oi.OrderStatus ASC", (int)status, ToSqlDateTime(fromDate), ToSqlDateTime(toDate));

            // The query text and repositories are built outside the try, so only running and
            // parsing the query are covered by it.
            try
            {
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                // No rows and any error both give an empty list.
                var orders = DeliveryCommonDataHelper.ParseOrdersByAcctFileterData(dataTable, userRepository, partnerRepository);

                return orders;
            }
            catch (Exception)
            {
                return new List<Order>();
            }
        }

        /// <summary>
        /// Get all orders
        /// </summary>
        public IList<Order> GetAllOrders()
        {
            // Same user and partner repositories as in FilterOrdersByStatus, for the parser.
            var userRepository = new UserRepository(Database);
            var partnerRepository = new PartnerRepository(Database);

            // Every OrdersInfo row, so an order with several status rows appears once per status
            // reached.
            var query = " SELECT * FROM OrdersInfo ORDER BY Acct ASC";

            try
            {
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                // No rows and any error both give an empty list.
                var orders = DeliveryCommonDataHelper.ParseOrdersByAcctFileterData(dataTable, userRepository, partnerRepository);

                return orders;
            }
            catch (Exception)
            {
                return new List<Order>();
            }
        }

        /// <summary>
        /// Filter orders by date
        /// </summary>
        public IList<Order> FilterOrdersByDate(DateTime fromDate, DateTime toDate)
        {
            var userRepository = new UserRepository(Database);
            var partnerRepository = new PartnerRepository(Database);

            // Like FilterOrdersByStatus without the status condition: every status row recorded
            // within the inclusive range.
            var query = string.Format(@"SET dateformat dmy
                                SELECT oi.Acct,oi.note,oi.OrderStatus,oi.UserRealTime,oi.PartnerID,oi.OperatorID,oi.UserID,oi.RefuseNote FROM OrdersInfo as oi                           
                                WHERE  oi.UserRealTime BETWEEN '{0}' AND '{1}'                                 
                                ORDER BY oi.OrderStatus ASC", ToSqlDateTime(fromDate), ToSqlDateTime(toDate));

            try
            {
                var dataTable = Database.ExecuteDataset(query).Tables[0];

                if (dataTable.Rows.Count == 0)
                {
                    return new List<Order>();
                }

                // No rows and any error both give an empty list.
                var orders = DeliveryCommonDataHelper.ParseOrdersByAcctFileterData(dataTable, userRepository, partnerRepository);

                return orders;
            }
            catch (Exception)
            {
                return new List<Order>();
            }
        }

        /// <summary>
        /// Lists the OperType 33 operation rows of one partner, optionally limited to an object.
        /// activeObjectId 0 drops the object filter.
        /// </summary>
        public IList<Order> GetClientCurrentOrders(int clientId, int activeObjectId)
        {
            string query;

            if (activeObjectId == 0)
            {
                // Operations.Note is selected twice, once aliased Description and once as Note.
                // The table is passed to the parser even when empty; only an exception gives an
                // empty list directly.
                query = string.Format(@"SELECT 
                                 Partners.PriceGroup, Partners.Company as PartnerName,Partners.Address,Partners.Address2,Operations.GoodID, Operations.Acct, Operations.Qtty,Operations.OperType,Operations.SrcDocID,Operations.UserID as UserID,
                                 Operations.OperatorID as OperatorID,Operations.PriceOut, Operations.VATOut, Operations.UserRealTime,Goods.Name as GoodName,Operations.Note AS Description, Goods.Code as GoodCode,
                                 Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                 Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOu6,
                                 Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9, Operations.Note
                           FROM Partners
                           INNER JOIN Operations ON Operations.PartnerID = Partners.ID
                           INNER JOIN Goods ON Operations.GoodID = Goods.ID
                           WHERE Partners.ID = {0} AND Operations.OperType=33
                           ORDER BY Operations.Acct ASC", clientId);
            }
            else
            {
                query = string.Format(@"SELECT 
                                 Partners.PriceGroup, Partners.Company as PartnerName,Partners.Address,Partners.Address2,Operations.GoodID, Operations.Acct, Operations.Qtty,Operations.OperType,Operations.SrcDocID,Operations.UserID as UserID,
                                 Operations.OperatorID as OperatorID,Operations.PriceOut, Operations.VATOut, Operations.UserRealTime,Goods.Name as GoodName,Operations.Note AS Description, Goods.Code as GoodCode,
                                 Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                 Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOu6,
                                 Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9, Operations.Note
                           FROM Partners
                           INNER JOIN Operations ON Operations.PartnerID = Partners.ID
                           INNER JOIN Goods ON Operations.GoodID = Goods.ID
                           WHERE Partners.ID = {0} 
                                 AND Operations.OperType=33
                                 AND Operations.ObjectID = {1}
                           ORDER BY Operations.Acct ASC", clientId, activeObjectId);
            }

            try
            {
                var dataTable = Database.ExecuteDataset(query).Tables[0];
                // Parsed with the order info callback, which runs one more query per order.
                var allUserOrders = DeliveryCommonDataHelper.ParsePartnerOrdersData(dataTable, GetOrderInfoByOrderAcct);

                return allUserOrders;
            }
            catch (Exception)
            {
                return new List<Order>();
            }
        }

        /// <summary>
        /// Lists OperType 2 operation rows of one partner, optionally limited to an object. TOP 50
        /// with ascending Acct keeps the 50 rows with the lowest account numbers, and the limit
        /// counts goods rows, not orders.
        /// </summary>
        public IList<Order> GetClientLastOrders(int clientId, int activeObjectId)
        {
            string query;

            if (activeObjectId == 0)
            {
                // Same column set as GetClientCurrentOrders, differing only in OperType 2 and the
                // TOP 50 limit.
                query = string.Format(@"SELECT TOP 50
                                         Partners.PriceGroup, Partners.Company as PartnerName,Partners.Address,Partners.Address2,Operations.GoodID, Operations.Acct, Operations.Qtty,Operations.OperType,
                                         Operations.PriceOut,Operations.OperatorID as OperatorID, Operations.VATOut,Operations.SrcDocID, Operations.UserRealTime,
                                         Goods.Name as GoodName,Operations.Note AS Description, Goods.Code as GoodCode,Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                         Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOu6,
                                         Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9, Operations.Note
                                  FROM Partners
                                  INNER JOIN Operations ON Operations.PartnerID = Partners.ID
                                  INNER JOIN Goods ON Operations.GoodID = Goods.ID
                                  WHERE Partners.ID = {0} AND Operations.OperType=2
                                  ORDER BY Operations.Acct ASC", clientId);
            }
            else
            {
                query = string.Format(@"SELECT TOP 50
                                         Partners.PriceGroup, Partners.Company as PartnerName,Partners.Address,Partners.Address2,Operations.GoodID, Operations.Acct, Operations.Qtty,Operations.OperType,
                                         Operations.PriceOut,Operations.OperatorID as OperatorID, Operations.VATOut,Operations.SrcDocID, Operations.UserRealTime,
                                         Goods.Name as GoodName,Operations.Note AS Description, Goods.Code as GoodCode,Goods.PriceOut1 as GoodPriceOut0, Goods.PriceOut2 as GoodPriceOut1, Goods.PriceOut3 as GoodPriceOut2,
                                         Goods.PriceOut4 as GoodPriceOut3, Goods.PriceOut5 as GoodPriceOut4, Goods.PriceOut6 as GoodPriceOut5, Goods.PriceOut7 as GoodPriceOu6,
                                         Goods.PriceOut8 as GoodPriceOut7, Goods.PriceOut9 as GoodPriceOut8, Goods.PriceOut10 as GoodPriceOut9, Operations.Note
                                  FROM Partners
                                  INNER JOIN Operations ON Operations.PartnerID = Partners.ID
                                  INNER JOIN Goods ON Operations.GoodID = Goods.ID
                                  WHERE Partners.ID = {0} 
                                        AND Operations.OperType=2
                                        AND Operations.ObjectID = {1}
                                  ORDER BY Operations.Acct ASC", clientId, activeObjectId);
            }

            try
            {
                // As in GetClientCurrentOrders, an empty table still goes to the parser and only
                // an exception gives an empty list directly.
                var dataTable = Database.ExecuteDataset(query).Tables[0];
                var allUserOrders = DeliveryCommonDataHelper.ParsePartnerOrdersData(dataTable, GetOrderInfoByOrderAcct);

                return allUserOrders;
            }
            catch (Exception)
            {
                return new List<Order>();
            }
        }

        /// <summary>
        /// The generic lookups and writes of the base repository are not supported for orders;
        /// calling any of these four throws NotSupportedException.
        /// </summary>
        public override Order GetById(int id)
        {
            throw new NotSupportedException();
        }

        public override Order Get(Order entity)
        {
            throw new NotSupportedException();
        }

        public override void Update(Order entity)
        {
            throw new NotSupportedException();
        }

        public override void Delete(Order entity)
        {
            throw new NotSupportedException();
        }
    }
}
