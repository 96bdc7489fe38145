/*
 * Reads users from Users and manages courier membership in DeliveryProSuppliers, where a row for a
 * user's ID marks that user as a courier and holds IsFree and DueAmount. Queries are built as text
 * and run through the Database from the base Repository. The listing queries skip user ID 1 and
 * rows with DELETED -1. The constructor alters the IsFree column before any other call can run.
 * Most methods log failures and return null or 0, while ChangeCourierStatus and
 * GetCourierDueAmount let exceptions through.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Cryptography;
using Telbebex.DeliveryPro.Common.Configuration;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class UserRepository : Repository<User>
    {
        /// <summary>
        /// Handed to ErrorLogger with each logged exception.
        /// </summary>
        private Assembly currentAssembly;

        public UserRepository(Database database)
            :base(database)
        {
            currentAssembly = Assembly.GetExecutingAssembly();

            // Database is set by the base constructor, which runs first, and a null Database skips
            // the column change. The ALTER runs on every construction with no catch, so a failure
            // there throws out of the constructor.
            if (Database!=null)
            {
                ChangeDeliveryProSuppliersColumnType();
            }
        }

        private void ChangeDeliveryProSuppliersColumnType()
        {
            var queryToExecute = string.Format("ALTER TABLE DeliveryProSuppliers ALTER COLUMN IsFree BIT NOT NULL");
            Database.ExecuteScalar(queryToExecute);
        }

        public IList<User> GetAllCouriers()
        {
            // The LEFT JOIN combined with UserID IS NOT NULL keeps only users that have a
            // DeliveryProSuppliers row. Only this query selects IsFree, and it passes true to
            // ParseUserData where GetAllOperators passes false.
            var queryToGetUsers = string.Format(
                @"SELECT Users.Code,Users.Name,Users.ID,Users.UserLevel,DeliveryProSuppliers.UserID,DeliveryProSuppliers.IsFree FROM Users
                                                      LEFT JOIN DeliveryProSuppliers on DeliveryProSuppliers.UserID=Users.ID
                                                      WHERE Users.ID !=1 AND 
                                                            Users.DELETED !=-1 AND
                                                            DeliveryProSuppliers.UserID IS NOT NULL");
            try
            {
                return DeliveryCommonDataHelper.ParseUserData(Database.ExecuteDataset(queryToGetUsers).Tables[0], Database,true);
            }
            catch (Exception e)
            {
                ErrorLogger.Instance.Write(e, currentAssembly);
                return null;
            }
        }

        public IList<User> GetAllOperators()
        {
            // Lists every non-deleted user except ID 1, couriers or not; the joined UserID is null
            // for users without a courier row.
            var queryToGetUsers = string.Format(
                @"SELECT Users.Code,Users.Name,Users.ID,Users.UserLevel,DeliveryProSuppliers.UserID FROM Users
                                                      LEFT JOIN DeliveryProSuppliers on DeliveryProSuppliers.UserID=Users.ID
                                                      WHERE Users.ID !=1 AND Users.DELETED !=-1");
            try
            {
                return DeliveryCommonDataHelper.ParseUserData(Database.ExecuteDataset(queryToGetUsers).Tables[0], Database,false);
            }
            catch (Exception e)
            {
                ErrorLogger.Instance.Write(e, currentAssembly);
                return null;
            }
        }
        public override IList<User> GetAllEntities()
        {
            try
            {
                var users = new List<User>();
               
                var queryToGetUsers = string.Empty;

                queryToGetUsers = string.Format(
                    @"SELECT Users.Code,Users.Name,Users.ID,Users.UserLevel,DeliveryProSuppliers.UserID FROM Users
                                                      LEFT JOIN DeliveryProSuppliers on DeliveryProSuppliers.UserID=Users.ID
                                                      WHERE Users.ID !=1 AND Users.DELETED !=-1");
                foreach (DataRow row in Database.ExecuteDataset(queryToGetUsers).Tables[0].Rows)
                {
                    // A non-null joined UserID means the user has a DeliveryProSuppliers row and
                    // so counts as a courier.
                    var isCourier = row.IsNull("UserID") ? false : true;
                    var user = new User();
                    user.Name = row["Name"].ToString();
                    user.Id = (int)row["ID"];
                    user.IsDeliveryGuy = isCourier;
                    user.UserLevel =(int)row["UserLevel"];
                    user.Code = row["Code"].ToString();

                    // One extra query per user reads that user's configkey47 value.
                    var queryToGetUserFilter = string.Format(string.Format(@"SELECT [Value] FROM Configuration WHERE UserID={0} AND [Key]='configkey47'", user.Id));
                    string activeFilterStringValue = (string)Database.ExecuteScalar(queryToGetUserFilter);

                    var activeFilterIntId = 0;
                    // A missing, null or non-numeric value leaves 0, which lists the user for
                    // every delivery object.
                    int.TryParse(activeFilterStringValue, out activeFilterIntId);

                    // A nonzero value must equal the active delivery object's Id: 3 is kept when
                    // that Id is 3 and dropped when it is 5. Because of ||, the Id is read only
                    // for nonzero values.
                    if (activeFilterIntId == 0 || activeFilterIntId == ConfigurationManager.Instance.Configuration.ActiveDeliveryObject.Id)
                    {
                        users.Add(user);
                    }

                  
                }
                return users;
            }
            catch (Exception e)
            {
                ErrorLogger.Instance.Write(e, currentAssembly);
                return null;
            }
        }
        public int CheckUser(string username, string password)
        {
            try
            {
                // The stored Password is compared with the encrypted input, so the column must
                // hold that same encrypted form.
                var encryptedPassword = Crypto.EncryptText(password);

                string userLoginQuery = string.Format(@"SELECT COUNT(ID) from Users where Users.Name='{0}' And Users.Password='{1}'",EscapeSqlValue(username),EscapeSqlValue(encryptedPassword));
                // Returns the number of matching users, and 0 when nothing matches or anything
                // throws, including the encryption.
                return int.Parse(Database.ExecuteScalar(userLoginQuery).ToString());
            }
            catch
            {
                return 0;
            }
        }

        public override User GetById(int id)
        {
            try
            {
                // With no matching row an empty User is returned, and only Name, Id and Code are
                // filled.
                var user = new User();
                string getUserQuery = string.Format("SELECT * FROM Users where id ={0} AND DELETED !=-1", id);
                var dataSet = Database.ExecuteDataset(getUserQuery);

                foreach (DataRow row in dataSet.Tables[0].Rows)
                {
                    user.Name = row["Name"].ToString();
                    user.Id = (int)row["ID"];
                    user.Code = row["Code"].ToString();
                }
                return user;
            }
            catch (Exception e)
            {
                ErrorLogger.Instance.Write(e, currentAssembly);
                return null;
            }

        }
        public void SaveUserSetting(User user)
        {
            try
            {
                var queryToCheckIfUserIsACourier = string.Format("SELECT * FROM DeliveryProSuppliers WHERE UserID = {0}",user.Id);

                // Toggles courier membership using only user.Id: a user without a
                // DeliveryProSuppliers row gets one and a user with one loses it, so two calls
                // restore the starting state. ExecuteScalar of SELECT * is null only when no row
                // exists.
                if (Database.ExecuteScalar(queryToCheckIfUserIsACourier)==null)
                {
                    // Values are positional, so they follow the table's column order: the user ID,
                    // then 1, then null.
                    var queryToInsertCourier = string.Format("INSERT INTO DeliveryProSuppliers Select {0},1,null",user.Id);
                    Database.ExecuteScalar(queryToInsertCourier);
                }
                else
                {
                    var queryToDeleteCourier = string.Format("DELETE FROM DeliveryProSuppliers WHERE UserID={0}", user.Id);

                    Database.ExecuteScalar(queryToDeleteCourier);
                }

            }
            catch (Exception e)
            {
                // Errors are logged and not rethrown, so the caller cannot tell whether the toggle
                // happened.
                ErrorLogger.Instance.Write(e, currentAssembly);
            }

        }

        public void ChangeCourierStatus(int courierId, int status, double dueAmount)
        {
            // InvariantCulture writes dueAmount with a decimal point, such as 12.5, so a
            // comma-decimal culture cannot put 12,5 into the SQL. status is stored in the BIT
            // column IsFree.
            var queryToUpdateCourier = string.Format(CultureInfo.InvariantCulture,
                @"UPDATE DeliveryProSuppliers
                             SET IsFree = {0},
                                 DueAmount={1}
                             WHERE UserID={2}",status,dueAmount,courierId);

             Database.ExecuteScalar(queryToUpdateCourier);
        }

        public override void Delete(User entity)
        {
            throw new NotImplementedException();
        }

        public override User Get(User entity)
        {
            throw new NotImplementedException();
        }

        public override void Update(User entity)
        {
            throw new NotImplementedException();
        }

        public override bool Add(User newEntity)
        {
            throw new NotImplementedException();
        }

        public double GetCourierDueAmount(int courierId)
        {
            var queryToGetDueAmount=string.Format(@"SELECT DueAmount FROM DeliveryProSuppliers
                             WHERE UserID={0}",courierId);

            // double.Parse reads the value's text in the current culture. With no courier row or a
            // NULL DueAmount this line throws to the caller, as there is no catch.
            return double.Parse(Database.ExecuteScalar(queryToGetDueAmount).ToString());
        }
    }
}
