/*
 * Tests the delivery repositories, each test against its own newly built MySQL database. One test
 * takes an order through the kitchen, the ready list and a courier to a sale, and another checks
 * how an order's status decides which lists show it. The others cover user login and courier
 * state, then partners, call history, ECR receipt numbers and the nomenclature repositories. Each
 * test starts with TestDatabase.Create, which drops and rebuilds its named database, and most call
 * Prepare to seed one goods group, one pizza and one client. App.config in the application data
 * folder is snapshotted per test instance and put back on Dispose.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Telbebex.DeliveryPro.Common.DataManagement;
using Telbebex.DeliveryPro.Common.DataManagement.Repository;
using Telbebex.DeliveryPro.Common.Enums;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Print;

namespace Telbebex.Delivery.Tests
{
    public class RepositoriesTests : IDisposable
    {
        private readonly KeptFiles kept = new KeptFiles(Path.Combine(Telbebex.Common.CommonModule.GetApplicationDataPath(), "App.config"));

        public void Dispose() => kept.Dispose();

        /// <summary>
        /// A client (price group 1, the second price) and a pizza of VAT group 1 in a kitchen group.
        /// </summary>
        private static Partner Prepare(Database db, UnitOfWorkRepository work, out int pizzaID)
        {
            // The pizza is inserted into the group just made, using db.Identity for the group's
            // new id; its Description is what the kitchen list shows later as the recipe.
            db.ExecuteNonQuery("INSERT INTO goodsgroups (Code, Name) VALUES ('K', 'Kitchen')");
            db.ExecuteNonQuery("INSERT INTO goods (Code, Name, PriceOut1, PriceOut2, TaxGroup, GroupID, Description) VALUES ('P1', 'Pizza', 10, 12, 1, ?, 'dough, cheese')", db.Identity("goodsgroups"));
            pizzaID = db.Identity("goods");
            work.Partners.CreateNewPartnersGroup("Delivery");
            Assert.True(work.Partners.Add(new Partner { Name = "Maria's", City = "Sofia", Address = "1 Vitosha Blvd", PhoneNumber = "0888123456", UserID = 1 }));
            // The client is found by a trailing part of its phone, 123456 of 0888123456.
            return work.Partners.GetByPhone("123456");
        }

        /// <summary>
        /// A user as the program's Users screen saves one (Users.EncryptText is the program's Crypto).
        /// </summary>
        private static int AddUser(Database db, string name, string password)
        {
            // The password is stored in its encrypted form, which CheckUser must match; values go
            // in as ? parameters, so a quote in a name or password reaches the table unchanged.
            db.ExecuteNonQuery("INSERT INTO users (Code, Name, Password, UserLevel) VALUES (?, ?, ?, 0)", name, name, Telbebex.Common.Crypto.EncryptText(password));
            return db.Identity("users");
        }

        private static Order Call(Partner client, int goodID, double qtty)
        {
            // Every call uses object 1 and user 1 and starts in Preparing, so the order stays on
            // the kitchen list until its status changes.
            var order = new Order { OperType = 33, ObjectID = 1, OperatorID = 1, User = new User { Id = 1 }, Partner = client, OrderTime = DateTime.Now, OrderNote = "Ring twice", OrderStatus = OrderStatus.Preparing };
            // Only the good's Id and quantity are given; the price comes from the goods table, as
            // the order total read back shows.
            order.Goods.Add(new Good { Id = goodID, Qtty = qtty, Description = "no onions" });
            return order;
        }

        [Fact]
        public void AnOrderGoesFromTheCallThroughTheKitchenToACourierAndIsSold()
        {
            using (Database db = TestDatabase.Create("telbebex_delivery_orders"))
            using (var work = new UnitOfWorkRepository(db))
            {
                Partner client = Prepare(db, work, out int pizzaID);
                // Saving a setting for the new user with only its Id registers it as a courier,
                // which is how GetAllCouriers finds exactly one below.
                work.Users.SaveUserSetting(new User { Id = AddUser(db, "Ivan", "secret") });
                Assert.True(work.Orders.Add(Call(client, pizzaID, 2), client.Id));

                Order open = Assert.Single(work.Orders.GetAllOrders(0));
                // 24 = 2 pizzas at the client's price of 12, PriceOut2 rather than PriceOut1 = 10.
                Assert.Equal(24, open.TotalPrice);
                Assert.Equal("Ring twice", open.OrderNote);
                Assert.Equal("Maria's", open.Partner.Name);
                KitchenOrder cooking = Assert.Single(work.Orders.GetKitchenEntities(0));
                Assert.Equal("dough, cheese", cooking.Goods.Single().Recipe);

                // Marking the order ready and then saving the ReadyForDelivery status takes it off
                // the kitchen list and puts it among ready, unassigned orders.
                work.Orders.MakeOrderReadyForDelivery(open, false);
                open.OrderStatus = OrderStatus.ReadyForDelivery;
                work.Orders.ChangeOrderStatus(open);
                Assert.Empty(work.Orders.GetKitchenEntities(0));
                Order ready = Assert.Single(work.Orders.GetAllReadyUnassignedOrders(0));

                User courier = Assert.Single(work.Users.GetAllCouriers());
                Assert.True(courier.IsFree);
                // Assigning the courier takes the order off the unassigned list and lists it under
                // that courier's ready orders.
                Assert.True(work.Orders.AssigneOrderToSupplier(ready, courier.Id));
                Assert.Empty(work.Orders.GetAllReadyUnassignedOrders(0));
                Assert.Single(work.Orders.FilterReadyOrdersByDeliveryGuy(courier.Id, OrderStatus.ReadyForDelivery, 0));

                // The sale: the order's goods at the client's price, VAT on top (the program's prices
                // hold none by default), due and paid in cash, out of the store.
                work.Orders.AddSaleOperation(ready);
                // FilterSales reads sales from today up to tomorrow, and the sale just made must
                // be the only one.
                Order sold = Assert.Single(work.Orders.FilterSales(DateTime.Today, DateTime.Today.AddDays(1), 0));
                Assert.Single(sold.Goods);
                // Expected total: 24 plus the VAT rate of group 1 read from vatgroups, rounded to
                // cents; a rate of 20, for example, would give 24 × 1.2 = 28.8.
                double total = Math.Round(24 * (1 + Convert.ToDouble(db.ExecuteScalar("SELECT VATValue FROM vatgroups WHERE Code = '1'")) / 100), 2);
                DataRow line = db.ExecuteDataset("SELECT Qtty, Sign, PriceOut, VATOut FROM operations WHERE OperType = 2 AND Acct = ?", sold.Acct).Tables[0].Rows.Cast<DataRow>().Single();
                // One sale line holds quantity 2, Sign -1 and a price of 12 without VAT.
                Assert.Equal(new object[] { 2.0, -1, 12.0 }, new[] { line["Qtty"], line["Sign"], line["PriceOut"] });
                // VATOut is per unit, so 2 × (12 + VATOut) must round to the same total.
                Assert.Equal(total, Math.Round(2 * (12 + (double)line["VATOut"]), 2));
                var payments = db.ExecuteDataset("SELECT Qtty, Mode, Type FROM payments WHERE OperType = 2 AND Acct = ? ORDER BY Mode", sold.Acct).Tables[0].Rows.Cast<DataRow>();
                // Rows are sorted by Mode, so the -1 row comes first; both have Type 1 and the
                // full total as Qtty.
                Assert.Equal(new[] { "-1 1 " + total, "1 1 " + total }, payments.Select(p => p["Mode"] + " " + p["Type"] + " " + p["Qtty"]));
                // No pizza was ever stocked, so selling 2 leaves -2 in object 1's store.
                Assert.Equal(-2.0, db.ExecuteScalar("SELECT Qtty FROM store WHERE ObjectID = 1 AND GoodID = ?", pizzaID));
            }
        }

        /// <summary>
        /// An order's records in OrdersInfo only grow: its highest status puts it in the kitchen
        /// (up to 1), among the ready ones (2, while no courier has it), the busy couriers' (up to 3)
        /// and the open ones (below 5).
        /// </summary>
        [Fact]
        public void AnOrderIsListedByItsHighestStatus()
        {
            using (Database db = TestDatabase.Create("telbebex_delivery_status"))
            using (var work = new UnitOfWorkRepository(db))
            {
                Partner client = Prepare(db, work, out int pizzaID);
                int courier = AddUser(db, "Ivan", "secret");
                // The three orders get Acct 1, 2 and 3 in the order they are added, as the lists
                // below show.
                for (int i = 0; i < 3; i++)
                    Assert.True(work.Orders.Add(Call(client, pizzaID, 1), client.Id));
                Order[] orders = work.Orders.GetAllOrders(0).ToArray();
                // Order 2 is moved to status 3 and order 3 to status 5, both assigned to the
                // courier, while order 1 stays in Preparing.
                foreach (var (order, status) in new[] { (orders[1], 3), (orders[2], 5) })
                {
                    Assert.True(work.Orders.AssigneOrderToSupplier(order, courier));
                    order.OperatorID = courier;
                    order.OrderStatus = (OrderStatus)status;
                    work.Orders.ChangeOrderStatus(order);
                }

                // Traced: only order 1 is still in the kitchen, orders 1 and 2 are open, only
                // order 3 reached status 5 today, the courier counts order 2 alone, and none is
                // ready and unassigned.
                Assert.Equal(new[] { 1 }, work.Orders.GetKitchenEntities(0).Select(o => o.Acct));
                Assert.Equal(new[] { 1, 2 }, work.Orders.GetAllOrders(0).Select(o => o.Acct));
                Assert.Equal(new[] { 3 }, work.Orders.FilterOrdersByStatus(DateTime.Today, DateTime.Today.AddDays(1), (OrderStatus)5).Select(o => o.Acct));
                Assert.Equal(1, work.Orders.CountOfAssignedOrderForEveryDeliveryGuy(courier, true));
                Assert.Empty(work.Orders.GetAllReadyUnassignedOrders(0));
            }
        }

        [Fact]
        public void AUserLogsInWithThePasswordTheProgramSavedAndIsMadeACourier()
        {
            using (Database db = TestDatabase.Create("telbebex_delivery_users"))
            using (var work = new UnitOfWorkRepository(db))
            {
                int id = AddUser(db, "Ivan", "pa'ss");
                // CheckUser gives 1 for the right name and password and 0 for a wrong password;
                // the quote in pa'ss must survive both the insert and the check.
                Assert.Equal(1, work.Users.CheckUser("Ivan", "pa'ss"));
                Assert.Equal(0, work.Users.CheckUser("Ivan", "secret"));

                // Before any setting is saved, the single user is listed as an operator but not as
                // a courier.
                Assert.False(Assert.Single(work.Users.GetAllOperators()).IsDeliveryGuy);
                work.Users.SaveUserSetting(new User { Id = id });
                // After ChangeCourierStatus with 0 and 12.5, the courier reads as not free and
                // 12.5 is due.
                work.Users.ChangeCourierStatus(id, 0, 12.5);
                User courier = Assert.Single(work.Users.GetAllCouriers());
                Assert.False(courier.IsFree);
                Assert.Equal(12.5, work.Users.GetCourierDueAmount(id));
                // Saving the courier's own settings back, as loaded, takes it off the couriers
                // list.
                work.Users.SaveUserSetting(courier);
                Assert.Empty(work.Users.GetAllCouriers());
            }
        }

        [Fact]
        public void PartnersCallsReceiptsAndTheNomenclatures()
        {
            // Sets the culture the delivery repositories use before any repository runs.
            TestDatabase.UseDeliveryCulture();
            using (Database db = TestDatabase.Create("telbebex_delivery_calls"))
            using (var work = new UnitOfWorkRepository(db))
            {
                Partner client = Prepare(db, work, out int pizzaID);
                // The phone filter finds the client by the part 0888 of its first number.
                Assert.Equal("Maria's", Assert.Single(work.Partners.GetFilteredPartners(ClientFilterEnum.Phone, "0888")).Name);
                client.PhoneNumber2 = "029876543";
                client.Address2 = "2nd floor";
                // Update stores the second phone and address, after which GetByPhone also finds
                // the client by part of the second number.
                work.Partners.Update(client);
                Assert.Equal(client.Id, Assert.Single(work.Partners.GetFilteredPartners(ClientFilterEnum.Company, "Maria")).Id);
                Partner bySecondPhone = work.Partners.GetByPhone("9876543");
                Assert.Equal(client.Id, bySecondPhone.Id);
                Assert.Equal("2nd floor", bySecondPhone.Address2);

                Assert.True(work.CallHistories.Add(new CallHistory { Partner = client, User = new User { Id = 1 }, IsAnswered = true, CallDuration = 30, Location = "Sofia", Description = "It's about the pizza" }));
                // For the same dates the call is found with (true, 1) and with (false, 0), but not
                // with (true, 0).
                CallHistory call = Assert.Single(work.CallHistories.FilterFromDateToDate(DateTime.Today, DateTime.Today.AddDays(1), true, 1));
                Assert.Equal("It's about the pizza", call.Description);
                Assert.Empty(work.CallHistories.FilterFromDateToDate(DateTime.Today, DateTime.Today.AddDays(1), true, 0));
                // Neither the dates of a filter nor a receipt's total depend on the thread's culture.
                Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
                Assert.Single(work.CallHistories.FilterFromDateToDate(DateTime.Today, DateTime.Today.AddDays(1), false, 0));
                // Plain bg-BG, whose separators differ from the delivery culture, stays in force
                // while the receipt repository runs; the delivery culture is set again afterwards.
                Thread.CurrentThread.CurrentCulture = new CultureInfo("bg-BG");

                var receipts = new ECRReceiptsRepository(db);
                // With no receipt saved yet for the device, the next sale number is 1; after
                // receipt 41 is saved it becomes 42, one past the saved ReceiptID.
                Assert.Equal(1, receipts.GetSaleNumber("DT000001"));
                receipts.SaveEcrReceipt(new Order { Acct = 5, TotalPrice = 24.5, User = new User { Id = 1 } },
                    new ECRData { ReceiptID = 41, ReceiptDate = DateTime.Now, ReceiptType = ReceiptTypes.FiscalReceipt, ECRID = "DT000001", Description = "it's 41" });
                Assert.Equal(42, receipts.GetSaleNumber("DT000001"));
                TestDatabase.UseDeliveryCulture();

                Assert.Equal("Pizza", Assert.Single(work.Goods.GetAllEntities()).Name);
                // Only one good exists, so the id after the pizza's finds nothing and GetById
                // returns null.
                Assert.Null(work.Goods.GetById(pizzaID + 1));
                Assert.Contains("Kitchen", new GoodsGroupsRepository(db).GetAllEntities().Select(g => g.Name));
                // The new database holds exactly one object.
                var center = Assert.Single(work.Objects.GetAllEntities());
                // Objects are equal by name, so a set keeps one of two with the same name.
                Assert.Single(new System.Collections.Generic.HashSet<DeliveryPro.Common.Models.Object> { center, new DeliveryPro.Common.Models.Object { Id = center.Id + 1, Name = center.Name } });
                // A freshly made database must give a non-empty currency name.
                Assert.False(string.IsNullOrEmpty(new CurrenciesRepository(db).GetCurrencyName()));
            }
        }
    }
}
