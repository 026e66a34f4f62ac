/*
 * Runs SQL text on an ADO connection with retries. ExecuteQuery returns a recordset and
 * ExecuteSqlNonQuery discards the result; both make up to sqlMaxRetries attempts and sleep
 * sqlRetryWait milliseconds after each failure. After a failure, DbErrorHandler tries to reopen
 * the connection when the exception text names the closed-connection check. DbActionSummary then
 * either logs a success that needed retries or throws a DataException carrying the last error once
 * every attempt has failed.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Threading;

namespace ZenteBex.TagIdManager
{
    static internal class ADOExtension
    {
        /// <summary>
        /// This is the total number of attempts, not extra retries. With the 199 ms wait, a
        /// statement that always fails blocks for about 10 × 199 = 1990 ms before the
        /// DataException.
        /// </summary>
        private static int sqlMaxRetries = 10;
        private static int sqlRetryWait = 199;
        public static DorteTia.LightODBC.ADORecordset ExecuteQuery(DorteTia.LightODBC.ADOConnection con, string sql)
        {
            DorteTia.LightODBC.ADORecordset rs = new DorteTia.LightODBC.ADORecordset();
            short cnt = default(short);
            bool success = default(bool);
            string lastErr = "";
            // The loop always runs at least once because sqlMaxRetries is positive, so cnt stays 0
            // only when the first attempt succeeds.
            while (!success & cnt < sqlMaxRetries)
            {
                try
                {
                    object recordsAffected = null;
                    // On success, the recordset from Execute replaces the empty one created above.
                    rs = con.Execute(sql, ref recordsAffected, -1);
                    success = true;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    cnt = checked((short)(cnt + 1));
                    Thread.Sleep(sqlRetryWait);
                    // Only the first 30 characters of the SQL go into the message, so a
                    // 100-character query is cut to its first 30. The full exception text follows
                    // on its own lines.
                    lastErr = string.Format("In ExecuteQuery('{0}') {1}{2}{1}", sql.Substring(0, Math.Min(30, sql.Length)), "\r\n", ex);
                    DbErrorHandler(ref con, ex.ToString());
                    ProjectData.ClearProjectError();
                }
            }
            DbActionSummary(cnt, success, lastErr);
            return rs;
        }

        public static void ExecuteSqlNonQuery(DorteTia.LightODBC.ADOConnection con, string sql)
        {
            short cnt = 0;
            bool success = false;
            string lastErr = "";
            while (!success & cnt < sqlMaxRetries)
            {
                try
                {
                    object recordsAffected = null;
                    con.Execute(sql, ref recordsAffected, -1);
                    success = true;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Thread.Sleep(sqlRetryWait);
                    cnt = checked((short)(cnt + 1));
                    // Unlike ExecuteQuery, this keeps the full SQL text in the message.
                    lastErr = string.Format("In ExecuteSqlNonQuery('{0}') {1}{2}{1}", sql, "\r\n", ex);
                    DbErrorHandler(ref con, ex.ToString());
                    ProjectData.ClearProjectError();
                }
            }
            DbActionSummary(cnt, success, lastErr);
        }

        private static void DbErrorHandler(ref DorteTia.LightODBC.ADOConnection con, string errStr)
        {
            // The reopen is chosen by matching a method name inside the exception text. Other
            // failures are retried on the connection as it is.
            if (errStr.Contains("LightODBC.ADOConnection.RaiseErrorIfClosed"))
            {
                try
                {
                    // A failed reopen is swallowed; the next attempt then fails again and counts
                    // toward the retry limit.
                    con.Open(null, null, null, -1);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }
        }

        private static void DbActionSummary(short retryCnt, bool bSuccess, string lastErr)
        {
            // A retryCnt of 0 means the first attempt succeeded, so nothing is logged or thrown.
            if (retryCnt > 0)
            {
                if (bSuccess)
                {
                    clsAppLogging.LogToFile("Execute...Query() succeeded after " + Conversions.ToString(retryCnt) + " retries", "TIDMGR");
                }
                else
                {
                    ThrowDataErr(lastErr);
                }
            }
        }

        private static void ThrowDataErr(string str)
        {
            throw new System.Data.DataException(str);
        }
    }

}
