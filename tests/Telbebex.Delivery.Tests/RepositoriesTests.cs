using System;
using System.Linq;
using Telbebex.Common;
using Telbebex.DeliveryPro.Common.DataManagement.Repository;
using Telbebex.DeliveryPro.Common.Enums;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Print;
using Telbebex.Operations;

namespace Telbebex.Delivery.Tests
{
    public class RepositoriesTests
    {
        /// <summary>
        /// A client, a pizza in a kitchen group and a courier (user 2, password "secret").
        /// </summary>
        private static Partner Prepare(Database db, UnitOfWorkRepository work, out int pizzaID)
        {
            db.ExecuteNonQuery("INSERT INTO goodsgroups (Code, Name) VALUES ('K', 'Kitchen')");
            db.ExecuteNonQuery("INSERT INTO goods (Code, Name, PriceOut1, PriceOut2, TaxGroup, GroupID, Description) VALUES ('P1', 'Pizza', 10, 12, 1, ?, 'dough, cheese')",
                db.ExecuteScalar("SELECT ID FROM goodsgroups WHERE Code = 'K'"));
            pizzaID = Convert.ToInt32(db.ExecuteScalar("SELECT ID FROM goods WHERE Code = 'P1'"));
            db.ExecuteNonQuery("INSERT INTO users (Code, Name, Password, UserLevel) VALUES ('2', 'Ivan', ?, 1)", Crypto.EncryptText("secret"));
            work.Partners.CreateNewPartnersGroup("Delivery");
            Assert.True(work.Partners.Add(new Partner { Name = "Maria's", City = "Sofia", Address = "1 Vitosha Blvd", PhoneNumber = "0888123456", UserID = 1 }));
            return work.Partners.GetByPhone("123456");
        }

        [Fact]
        public void AnOrderGoesFromTheCallThroughTheKitchenToACourierAndASale()
        {
            TestDatabase.UseDeliveryCulture();
            using (Database db = TestDatabase.Create("telbebex_delivery_orders"))
            using (var work = new UnitOfWorkRepository(db))
            {
                Partner client = Prepare(db, work, out int pizzaID);
                var order = new Order { OperType = 33, ObjectID = 1, OperatorID = 1, User = new User { Id = 1 }, Partner = client, OrderTime = DateTime.Now, OrderNote = "Ring twice" };
                order.Goods.Add(new Good { Id = pizzaID, Qtty = 2, Description = "no onions" });
                Assert.True(work.Orders.Add(order, client.Id));

                // The client's price group 1 takes the second price.
                Order open = Assert.Single(work.Orders.GetAllOrders(0));
                Assert.Equal(24, open.TotalPrice);
                Assert.Equal("Ring twice", open.OrderNote);
                Assert.Equal("Maria's", open.Partner.Name);
                KitchenOrder cooking = Assert.Single(work.Orders.GetKitchenEntities(0));
                Assert.Equal("dough, cheese", cooking.Goods.Single().Recipe);

                work.Orders.MakeOrderReadyForDelivery(open, false);
                open.OrderStatus = OrderStatus.ReadyForDelivery;
                open.OperatorID = 1;
                work.Orders.ChangeOrderStatus(open);
                Assert.Empty(work.Orders.GetKitchenEntities(0));
                Order ready = Assert.Single(work.Orders.GetAllReadyUnassignedOrders(0));

                work.Users.SaveUserSetting(new User { Id = 2 });
                User courier = Assert.Single(work.Users.GetAllCouriers());
                Assert.True(courier.IsFree);
                Assert.True(work.Orders.AssigneOrderToSupplier(ready, courier.Id));
                Assert.Empty(work.Orders.GetAllReadyUnassignedOrders(0));
                Assert.Single(work.Orders.FilterReadyOrdersByDeliveryGuy(courier.Id, OrderStatus.ReadyForDelivery, 0));
                Assert.Equal(1, work.Orders.CountOfAssignedOrderForEveryDeliveryGuy(courier.Id, false));

                // The sale AddSaleOperation makes of the order.
                var sale = new Sale(db, db, TestDatabase.Settings("telbebex_delivery_orders"), CommonModule.TOperType.operSale);
                sale.LoadPriceRules();
                sale.DocSourceNumber = new[] { ready.Acct };
                sale.LoadOperationFromDatabase(CommonModule.TOperType.operOrder, ready.Acct);
                sale.CalculateTotal();
                sale.Validate();
                int acct = sale.GetSupposedNextAcct();
                sale.InitPayment(true, acct);
                sale.DocNumber = acct;
                sale.DocDate = DateTime.Today;
                sale.Save();
                sale.TrackSourceDocumentChanges();
                Order sold = Assert.Single(work.Orders.FilterSales(DateTime.Today, DateTime.Today.AddDays(1), 0));
                Assert.Equal(24, sold.TotalPrice);
                Assert.Equal(sale.TotalValue, Convert.ToDouble(db.ExecuteScalar("SELECT SUM(Qtty * Mode) * -1 FROM payments WHERE Mode = -1 AND OperType = 2")));
            }
        }

        [Fact]
        public void UsersCallsReceiptsAndNomenclatures()
        {
            TestDatabase.UseDeliveryCulture();
            using (Database db = TestDatabase.Create("telbebex_delivery_calls"))
            using (var work = new UnitOfWorkRepository(db))
            {
                Partner client = Prepare(db, work, out int pizzaID);
                Assert.Equal(1, work.Users.CheckUser("Ivan", "secret"));
                Assert.Equal(0, work.Users.CheckUser("Ivan", "wrong"));

                Assert.True(work.CallHistories.Add(new CallHistory { Partner = client, User = new User { Id = 2 }, IsAnswered = true, CallDuration = 30, Location = "Sofia", Description = "It's about the pizza" }));
                CallHistory call = Assert.Single(work.CallHistories.FilterFromDateToDate(DateTime.Today, DateTime.Today.AddDays(1), true, 1));
                Assert.Equal("Ivan", call.User.Name);
                Assert.Empty(work.CallHistories.FilterFromDateToDate(DateTime.Today, DateTime.Today.AddDays(1), true, 0));

                var receipts = new ECRReceiptsRepository(db);
                Assert.Equal(1, receipts.GetSaleNumber("DT000001"));
                receipts.SaveEcrReceipt(new Order { Acct = 5, TotalPrice = 24, User = new User { Id = 1 } },
                    new ECRData { ReceiptID = 41, ReceiptDate = DateTime.Now, ReceiptType = ReceiptTypes.FiscalReceipt, ECRID = "DT000001", Description = "it's 41" });
                Assert.Equal(42, receipts.GetSaleNumber("DT000001"));

                Assert.Equal("Pizza", Assert.Single(work.Goods.GetAllEntities()).Name);
                Assert.Equal("Kitchen", Assert.Single(new GoodsGroupsRepository(db).GetAllEntities()).Name);
                Assert.Single(work.Objects.GetAllEntities());
                Assert.False(string.IsNullOrEmpty(new CurrenciesRepository(db).GetCurrencyName()));
            }
        }
    }
}
