/*
 * Thin helpers that run a query through ADOExtension.ExecuteQuery and read the first column of the
 * first row, plus quote escaping for building SQL text. Every failure, including an empty result
 * or a NULL value, is rethrown as a plain Exception. Its message is the inner exception text
 * followed by the SQL, so callers cannot tell those cases apart by exception type.
 */
using DorteTia.VB6Library;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;

namespace ZenteBex.TagIdManager
{
    static internal class modSql
    {
        public static int GetSqlScalar(string sql, DorteTia.LightODBC.ADOConnection conn)
        {
            try
            {
                // The using block disposes the recordset on every path, in addition to the
                // explicit Close calls.
                using (DorteTia.LightODBC.ADORecordset rs = ADOExtension.ExecuteQuery(conn, sql))
                {
                    if (rs.EOF)
                    {
                        rs.Close();
                        throw new Exception("Empty recordset");
                    }
                    else if (!VB6VariantMethods.IsNull6(rs.Fields[0].Value))
                    {
                        // Any value Convert.ToInt32 accepts, such as the text 7, becomes the
                        // result. A value it rejects is wrapped like any other failure.
                        int ID = Convert.ToInt32(rs.Fields[0].Value);
                        rs.Close();
                        return ID;
                    }
                    else
                    {
                        rs.Close();
                        throw new NullReferenceException("NULL value returned");
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                throw new Exception(string.Format("{0}{1}{2}", ex.ToString(), "\r\n", sql));
            }
        }

        public static string GetSqlString(string sql, DorteTia.LightODBC.ADOConnection conn)
        {
            try
            {
                // There is no using block here, so the recordset is closed explicitly on each
                // branch instead.
                DorteTia.LightODBC.ADORecordset rs = ADOExtension.ExecuteQuery(conn, sql);
                if (rs.EOF)
                {
                    rs.Close();
                    throw new NullReferenceException("Empty recordset");
                }
                else if (!VB6VariantMethods.IsNull6(rs.Fields[0].Value))
                {
                    string str = Convert.ToString(rs.Fields[0].Value);
                    rs.Close();
                    return str;
                }
                else
                {
                    rs.Close();
                    throw new NullReferenceException("NULL value returned");
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                throw new Exception(string.Format("{0}{1}{2}", ex.ToString(), "\r\n", sql));
            }
        }

        public static string SqlQuote(string value)
        {
            // Doubles each single quote, so O'X becomes O''X, and returns an empty string for
            // null.
            return value == null ? "" : value.Replace("'", "''");
        }
    }
}
