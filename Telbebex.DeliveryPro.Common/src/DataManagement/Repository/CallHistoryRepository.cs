/*
 * Stores call records and reads them back with the partner's company and phone and the operator's
 * name. Add writes one row stamped with the server's current time. The three read methods join
 * CallHistory with Partners and Users and pass the resulting table to
 * DeliveryCommonDataHelper.ParseCallHistoryData; they differ in row limit, ordering and filters.
 * Exceptions are logged through ErrorLogger with this assembly. GetAllEntities and LoadRecentCalls
 * then return null, while the date filter returns an empty list. The id and entity lookups, Update
 * and Delete throw NotSupportedException.
 */
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using System;
using System.Collections.Generic;
using System.Reflection;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class CallHistoryRepository : Repository<CallHistory>
    {
        /// <summary>
        /// Captured once in the constructor and passed along with every logged exception.
        /// </summary>
        Assembly currentAssembly;
        /// <summary>
        /// Initializes a new instance of the <see cref="CallHistoryRepository"/> class.
        /// </summary>
        /// <param name="database">The database.</param>
        public CallHistoryRepository(Database database)
            : base(database)
        {
            this.currentAssembly = System.Reflection.Assembly.GetExecutingAssembly();
        }

        public override bool Add(CallHistory newCall)
        {
            try
            {
                // Each flag is stored as 1 for true and 0 for false.
                int answered = Convert.ToInt32(newCall.IsAnswered);
                int isBlocked = Convert.ToInt32(newCall.IsBlocked);

                // The call time comes from GETDATE() on the server, not from newCall. Text values
                // are placed inside single quotes after EscapeSqlText, and numbers are placed into
                // the text directly. A null Partner or User throws here, which is logged and
                // turned into false.
                var sql = string.Format(@"INSERT INTO CallHistory (PartnerID, DateTime, IsAnsweredState,
                                                           CallDuration, Location, IsBlocked, Description,UserID)
                                  VALUES ({0}, GETDATE(), {1}, {2},
                                          '{3}', {4}, '{5}',{6})",
                                          newCall.Partner.Id,
                                          answered,
                                          newCall.CallDuration,
                                          EscapeSqlText(newCall.Location),
                                          isBlocked,
                                          EscapeSqlText(newCall.Description),
                                          newCall.User.Id);

                // True when at least one row was inserted.
                return Database.ExecuteNonQuery(sql) > 0;
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, currentAssembly);
                return false;
            }
        }

        public override IList<CallHistory> GetAllEntities()
        {
            // Inner joins drop any call whose partner or user row is missing, and no ORDER BY is
            // given, so the row order is not fixed.
            var sql = @"SELECT Partners.Company AS ClientName,Partners.Phone AS ClientPhoneNumber,CallHistory.DateTime AS CallDate,CallHistory.CallDuration,CallHistory.IsAnsweredState AS CallState,
                                  CallHistory.Location,CallHistory.Description AS CallDescription,CallHistory.IsBlocked AS IsBlocked,Users.Name AS OperatorName FROM CallHistory
                                  INNER JOIN Partners ON Partners.ID=PartnerID
                                  INNER JOIN Users ON Users.ID=CallHistory.UserId";
            try
            {
                var dt = Database.ExecuteDataset(sql).Tables[0];

                return DeliveryCommonDataHelper.ParseCallHistoryData(dt);
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, currentAssembly);
                // On failure, callers get null here, not an empty list.
                return null;
            }
        }

        /// <summary>
        /// Gets the last N records
        /// </summary>
        /// <param name="numberOfRecords">Number of records to get</param>
        /// <returns>List with last N records</returns>
        public IList<CallHistory> LoadRecentCalls(int numberOfRecords = 20)
        {
            // TOP is combined with ORDER BY DateTime descending, so the most recent rows are
            // returned.
            var sql = string.Format(@"SELECT TOP {0} Partners.Company AS ClientName,Partners.Phone AS ClientPhoneNumber,CallHistory.DateTime AS CallDate,CallHistory.CallDuration,
                              CallHistory.IsAnsweredState AS CallState,CallHistory.Location,CallHistory.Description AS CallDescription,
                              CallHistory.IsBlocked AS IsBlocked,Users.Name AS OperatorName FROM CallHistory
                              Inner Join Partners ON Partners.ID=PartnerID
                              Inner Join Users ON Users.ID=CallHistory.UserId
                              ORDER BY CallHistory.DateTime DESC", numberOfRecords);
            // With the default numberOfRecords of 20, the query begins "SELECT TOP 20"; the count
            // is written straight into the text.
            try
            {
                var dt = Database.ExecuteDataset(sql).Tables[0];
                return DeliveryCommonDataHelper.ParseCallHistoryData(dt);
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, currentAssembly);
                // As with GetAllEntities, a failure is logged and null is returned.
                return null;
            }
        }

        public IList<CallHistory> FilterFromDateToDate(DateTime fromDate, DateTime toDate, bool filterByState, int state)
        {
            var sql = string.Empty;

            // When filterByState is false, the state argument is ignored.
            if (!filterByState)
            {
                // The dates are written day-month-year, and the server is told to read
                // them as day-month-year. Both ends of BETWEEN are inclusive.
                sql = string.Format(@"SET dateformat dmy 
                           SELECT Partners.Company AS ClientName,Partners.Phone AS ClientPhoneNumber,CallHistory.DateTime AS CallDate,CallHistory.CallDuration,CallHistory.IsAnsweredState AS CallState,
                                  CallHistory.Location,CallHistory.Description AS CallDescription,CallHistory.IsBlocked AS IsBlocked,Users.Name AS OperatorName FROM CallHistory
                                  INNER JOIN Partners ON Partners.ID=PartnerID
                                  INNER JOIN Users ON Users.ID=CallHistory.UserId
                            WHERE DateTime between '{0}' and '{1}' 
                            ORDER BY DateTime Desc", ToSqlDateTime(fromDate), ToSqlDateTime(toDate));
            }
            else
            {
                // The extra condition keeps only rows whose IsAnsweredState equals state; for
                // example, state 1 keeps only rows stored with 1.
                sql = string.Format(@"SET dateformat dmy 
                           SELECT Partners.Company AS ClientName,Partners.Phone AS ClientPhoneNumber,CallHistory.DateTime AS CallDate,CallHistory.CallDuration,CallHistory.IsAnsweredState AS CallState,
                                  CallHistory.Location,CallHistory.Description AS CallDescription,CallHistory.IsBlocked AS IsBlocked,Users.Name AS OperatorName FROM CallHistory
                                  INNER JOIN Partners ON Partners.ID=PartnerID
                                  INNER JOIN Users ON Users.ID=CallHistory.UserId
                            WHERE DateTime between '{0}' AND '{1}' 
                            AND IsAnsweredState = {2}
                            ORDER BY DateTime Desc", ToSqlDateTime(fromDate), ToSqlDateTime(toDate), state);

            }

            try
            {
                var receivedData = Database.ExecuteDataset(sql).Tables[0];
                // An empty result returns a new list without calling the parser.
                if (receivedData.Rows.Count == 0)
                {
                    return new List<CallHistory>();
                }

                return DeliveryCommonDataHelper.ParseCallHistoryData(receivedData);
            }
            catch (Exception ex)
            {
                ErrorLogger.Instance.Write(ex, currentAssembly);
                // Unlike the other read methods, a failure is logged and turned into an empty
                // list, so it looks the same as finding no calls in the range.
                return new List<CallHistory>();
            }
        }

        /// <summary>
        /// Doubles each single quote so the value stays inside its quoted literal; for example,
        /// it's becomes it''s. Null stays null, which string.Format renders as nothing, so the
        /// column receives an empty string rather than NULL.
        /// </summary>
        private static string EscapeSqlText(object value)
        {
            return value == null ? null : value.ToString().Replace("'", "''");
        }

        private enum CallState
        {
            All = 0,
            Answered = 1,
            Missed = 2,
        }

        /// <summary>
        /// This lookup, and the Update, Delete and Get overrides below, throw
        /// NotSupportedException; records can only be added and listed.
        /// </summary>
        public override CallHistory GetById(int id)
        {
            throw new NotSupportedException();
        }

        public override void Update(CallHistory entity)
        {
            throw new NotSupportedException();
        }

        public override void Delete(CallHistory entity)
        {
            throw new NotSupportedException();
        }

        public override CallHistory Get(CallHistory entity)
        {
            throw new NotSupportedException();
        }
    }
}
