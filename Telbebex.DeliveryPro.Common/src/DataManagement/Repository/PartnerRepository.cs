/*
 * Reads and writes partner rows in the Partners table and creates groups in PartnersGroups,
 * building each SQL command as text and running it through the Database held by the base
 * Repository. Every string spliced into a quoted literal passes through EscapeSqlValue. Reads skip
 * rows whose DELETED is -1. Add, GetById and GetByPhone log failures through ErrorLogger and
 * return false or null, while Update, CreateNewPartnersGroup and GetFilteredPartners let
 * exceptions reach the caller. Add needs a group named Delivery to exist, which
 * CreateNewPartnersGroup can create.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Text;
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Enums;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class PartnerRepository : Repository<Partner>
    {
        /// <summary>
        /// Passed to ErrorLogger with each caught exception; GetExecutingAssembly returns the
        /// assembly that holds this repository.
        /// </summary>
        private Assembly currentAssembly;
        public PartnerRepository(Database database)
            :base(database)
        {
            currentAssembly = Assembly.GetExecutingAssembly();
        }

        public override bool Add(Partner newPartner)
        {
            try
            {
                // Name fills both Company and Company2, and unused text columns get a single
                // space. PriceGroup is 1, Discount 0, Type 0 and IsVeryUsed -1. UserID comes from
                // the partner, GroupID from the Delivery group and UserRealTime from GETDATE().
                // Deleted is 0, so the new row passes the reads' DELETED != -1 filter. The group
                // lookup runs as its own query while the arguments are built, before the insert.
                var queryToExecute = string.Format(@"INSERT INTO Partners(Code,Company,Company2,MOL,MOL2,City,City2,Address,Address2
                                                             ,Phone,Phone2,Fax,eMail,TaxNo,Bulstat,BankName,BankCode,BankAcct,BankVATName
                                                             ,BankVATCode,BankVATAcct,PriceGroup,Discount,Type,IsVeryUsed,UserID,GroupID
                                                             ,UserRealTime,Deleted,CardNumber,Note1,Note2,PaymentDays)
                                VALUES(' ','{0}','{1}',' ',' ','{2}',' ',
                                       '{3}','{4}','{5}','{6}',' ',' ',' ',' ',' ',' ',
                                       ' ',' ',' ',' ',1,0,0,-1,{7},{8},GETDATE(),0,' ',' ',' ',0)", EscapeSqlValue(newPartner.Name),EscapeSqlValue(newPartner.Name),EscapeSqlValue(newPartner.City),EscapeSqlValue(newPartner.Address),EscapeSqlValue(newPartner.Address2),
                                            EscapeSqlValue(newPartner.PhoneNumber),EscapeSqlValue(newPartner.PhoneNumber2),newPartner.UserID,GetGroupIDByName("Delivery"));

                // The result is ignored; reaching the return only means the insert raised no
                // exception.
                Database.ExecuteScalar(queryToExecute);

                return true;
            }
            catch (Exception e)
            {
                ErrorLogger.Instance.Write(e, currentAssembly);
                return false;
            }
        }

        /// <summary>
        /// Returns the ID of the PartnersGroups row with that name; with no match, unboxing the
        /// result to int throws, which Add catches and turns into false.
        /// </summary>
        private int GetGroupIDByName(string name)
        {
            string queryTogetGroudId = "SELECT ID FROM PartnersGroups WHERE Name = '" + EscapeSqlValue(name) + "'";
            return (int)Database.ExecuteScalar(queryTogetGroudId);
        }

        public override Partner GetById(int id)
        {
            try
            {
                // With no matching row an empty Partner comes back, not null; null means an
                // exception was logged. If several rows matched, the last row's values would win.
                // Only Company, not Name, is filled here, unlike GetByPhone.
                var partner = new Partner();
                string queryToExecute = string.Format("SELECT * FROM Partners WHERE ID ={0} AND DELETED != -1 ", id);
                var dataSet = Database.ExecuteDataset(queryToExecute);

                foreach (DataRow row in dataSet.Tables[0].Rows)
                {
                    partner.Company = row["Company"].ToString();
                    partner.City = row["City"].ToString();
                    partner.PhoneNumber = row["Phone"].ToString();
                    partner.PriceGroup = (int)row["PriceGroup"];
                    partner.Id =(int)row["ID"];
                }

                return partner;
            }
            catch (Exception e)
            {
                ErrorLogger.Instance.Write(e, currentAssembly);
                return null;
            }

        }

        public override void Update(Partner partner)

        {
            // Name goes to both Company and Company2, as in Add. {6} is the ID in the WHERE clause
            // and {7} is Address2, so the argument list must stay in step with these numbers.
            // There is no catch, so failures reach the caller.
            string queryToExecute = string.Format(
                @"UPDATE Partners 
                              SET Company='{0}',
                                  Company2='{1}',
                                  City='{2}',
                                  Address='{3}',
                                  Phone='{4}',
                                  Phone2='{5}',
                                  Address2='{7}'
                              WHERE ID='{6}'"
                , EscapeSqlValue(partner.Name), EscapeSqlValue(partner.Name), EscapeSqlValue(partner.City), EscapeSqlValue(partner.Address), EscapeSqlValue(partner.PhoneNumber), EscapeSqlValue(partner.PhoneNumber2), partner.Id, EscapeSqlValue(partner.Address2));
            Database.ExecuteScalar(queryToExecute);
        }
        public void CreateNewPartnersGroup(string groupName)
        {
            // A group whose name already exists is left alone, so two calls with one name insert
            // only one row.
            string query= "SELECT Name FROM PartnersGroups WHERE Name = '"+EscapeSqlValue(groupName)+"'";

            if (Database.ExecuteScalar(query) == null)
            {
                string nextCode;
                // LIKE 'AA_' matches three-character codes that start with AA, and the highest by
                // ORDER BY DESC is the base for the next code; with none yet, the first code is
                // AAA.
                string queryToGetLastAddedCode = "SELECT TOP 1 Code FROM PartnersGroups WHERE Code LIKE 'AA_' ORDER BY Code DESC";

                var lastfaddedCode=Database.ExecuteScalar(queryToGetLastAddedCode);

                if (lastfaddedCode==null)
                {
                    nextCode = "AAA";
                }
                else
                {

                   nextCode = GetNextCode(lastfaddedCode.ToString()); ;
                }


                string queryToInsert = "INSERT INTO PartnersGroups(Name,Code) VALUES('"+EscapeSqlValue(groupName)+"','"+EscapeSqlValue(nextCode)+"')";

                Database.ExecuteScalar(queryToInsert);
            }
        }

        /// <summary>
        /// Raises the last ASCII character by one: AAC gives AAD. The input must be non-empty,
        /// since an empty string makes the index -1 and throws.
        /// </summary>
        private string GetNextCode(string v)
        {
            byte[] bytes = System.Text.Encoding.ASCII.GetBytes(v);

            byte last = bytes[bytes.Length-1];

            last = (byte)(last + 1);

            bytes[bytes.Length - 1] = last;

            return System.Text.Encoding.ASCII.GetString(bytes); 
        }

        public Partner GetByPhone(string phoneNumber)
        {
           
            try
            {
                var partner = new Partner();

                // The leading % makes this a suffix match on Phone or Phone2, so 1234 finds a
                // stored 0881234. Several matches leave the last row's values, and none leaves a
                // Partner with no row data copied.
                string queryToExecute = "SELECT * FROM Partners WHERE (Partners.Phone LIKE '%" + EscapeSqlValue(phoneNumber) + "' OR Partners.Phone2 LIKE '%" + EscapeSqlValue(phoneNumber) + "') AND DELETED != -1";

                var dataSet = Database.ExecuteDataset(queryToExecute);

                foreach (DataRow row in dataSet.Tables[0].Rows)
                {
                    partner.Id = (int)row["ID"];
                    partner.Name = row["Company"].ToString();
                    partner.PhoneNumber = row["Phone"].ToString();
                    partner.PhoneNumber2 = row["Phone2"].ToString();
                    partner.Address = row["Address"].ToString();
                    partner.Address2 = row["Address2"].ToString();
                    partner.City = row["City"].ToString();
                    partner.PriceGroup = (int)row["PriceGroup"];
                }
                return partner;
            }
            catch (Exception e)
            {
                ErrorLogger.Instance.Write(e, currentAssembly);
                return null;
            }
        }

        public List<Partner> GetFilteredPartners(ClientFilterEnum filterBy,string filter)
        {
            var queryToExecute =string.Empty;
            var escapedFilter = EscapeSqlValue(filter);

            // The enum member's name is written in as the column name, so Company, Phone and eMail
            // must match Partners columns. Matching is a substring search, and Phone also searches
            // Phone2. Any other value leaves the query empty.
            switch (filterBy)
            {
                case ClientFilterEnum.Company:
                    queryToExecute = string.Format("SELECT * FROM Partners WHERE ({0} LIKE '%{1}%') AND  DELETED != -1", filterBy, escapedFilter);
                    break;
                case ClientFilterEnum.Phone:
                    queryToExecute = string.Format("SELECT * FROM Partners WHERE ({0} LIKE '%{1}%' OR Phone2 LIKE '%{2}%' ) AND  DELETED != -1", filterBy, escapedFilter,escapedFilter);
                    break;
                case ClientFilterEnum.eMail:
                    queryToExecute = string.Format("SELECT * FROM Partners WHERE ({0} LIKE '%{1}%') AND  DELETED != -1", filterBy, escapedFilter);
                    break;
                default:
                    break;
            }
            var partners = new List<Partner>();
            // No catch here, so database errors reach the caller. Each row becomes a new Partner,
            // and no matches give an empty list.
            var dataSet = Database.ExecuteDataset(queryToExecute);
            foreach (DataRow row in dataSet.Tables[0].Rows)
            {
                var partner = new Partner();
                partner.Id = (int)row["ID"];
                partner.Name = row["Company"].ToString();
                partner.PhoneNumber = row["Phone"].ToString();
                partner.PhoneNumber2 = row["Phone2"].ToString();
                partner.Address = row["Address"].ToString();
                partner.Address2 = row["Address2"].ToString();
                partner.City = row["City"].ToString();
                partner.PriceGroup = (int)row["PriceGroup"];
                partners.Add(partner);
            }
            return partners;
        }

        public override void Delete(Partner entity)
        {
            throw new NotImplementedException();
        }

        public override IList<Partner> GetAllEntities()
        {
            throw new NotImplementedException();
        }

        public override Partner Get(Partner partner)
        {
            throw new NotImplementedException();
        }
    }

}
