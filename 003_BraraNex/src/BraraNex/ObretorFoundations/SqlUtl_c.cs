/*
 * Implements record locks as rows of a LockRecord table, identified by table name, record key,
 * computer name and process id, and also reads the server clock. LockRecord inserts a row; if the
 * insert throws, checkLockRecord looks for an existing lock to tell a lock held by this process
 * from one held elsewhere. UnLockRecord and UnLockRecordsByPid delete rows belonging to this
 * computer. Each instance method opens its own DBMSBraranex connection from the string given to
 * SetConnectionString and closes it before returning. TracingInfo_s carries the client and server
 * identifiers that are written to and matched against those rows.
 */
using System;
using System.Diagnostics;

namespace BraraNex.ObretorFoundations
{
    /// <summary>
    /// The process ids start at 0xFFFFFFFF and the names start empty until fillUserTracingInfo
    /// fills them.
    /// </summary>
    public class TracingInfo_s
    {
        public ulong SqlPid;
        public string SqlHostInfo;
        public ulong clientWindowsPid;
        public string LocalComputerName;
        public TracingInfo_s()
        {
            init();
        }

        public void init()
        {
            SqlPid = 0xFFFFFFFF;
            SqlHostInfo = "";
            clientWindowsPid = 0xFFFFFFFF;
            LocalComputerName = "";
        }
    }

    public class SqlUtl_c
    {
        /// <summary>
        /// Starts null. LockRecord and UnLockRecord compare it with "", so a null name counts as
        /// set and is sent as an empty string through the ?? fallback.
        /// </summary>
        string m_ApplicationUserName;
        string m_connectionString;

        public void SetConnectionString(string ConnectionString)
        {
            m_connectionString = ConnectionString;
        }

        public string ApplicationUserName
        {
            get { return m_ApplicationUserName; }
            set { m_ApplicationUserName = value; }
        }

        /// <summary>
        /// Legge il datetime attuale dal server
        /// Non fa nessun giro strano con le ore
        /// lo prende così come è !!!
        /// </summary>
        public static DateTime GetServerDateTime(string connectionString)
        {
            // Uses its own connection. Because it is opened here, checkConn inside ExecSql leaves
            // it as it is.
            DBMSBraranex LoginSql = new DBMSBraranex();
            int err = 0;
            string datetimeFromServer = null;
            LoginSql.ConnectionString = connectionString;
            LoginSql.Connection.Open();
            string sqlString = "SELECT NOW()";
            try
            {
                LoginSql.ExecSql(sqlString);
                if (LoginSql.Reader.Read())
                {
                    datetimeFromServer = LoginSql.Reader.GetValue(0).ToString();
                }
                else
                {
                    err = 1;
                }
            }
            catch
            {
                err = -1;
            }
            LoginSql.Reader.Close();
            LoginSql.Connection.Close();
            if (err != 0)
            {
                // If the query throws or returns no row, the local clock is returned instead.
                return DateTime.Now;
            }
            // The server value is turned into text and parsed back with the current culture; no
            // time zone conversion is applied.
            return DateTime.Parse(datetimeFromServer);
        }

        public static void fillUserTracingInfo(ref DBMSBraranex ObretorDBMS, out TracingInfo_s TracingInfo)
        {
            TracingInfo = new TracingInfo_s();
            // ServerThread is the server-side id of this connection; it is stored in the
            // ServerThreadId column by LockRecord.
            TracingInfo.SqlPid = (ulong)ObretorDBMS.Connection.ServerThread;
            // Stores the connection string exactly as the connection reports it.
            TracingInfo.SqlHostInfo = ObretorDBMS.Connection.ConnectionString;
            TracingInfo.clientWindowsPid = (ulong)Process.GetCurrentProcess().Id;
            TracingInfo.LocalComputerName = System.Environment.MachineName;
        }

        /// <summary>
        /// The first query checks whether any lock row exists for the table and key. If none
        /// exists, it closes the reader and connection and returns 0; if the query throws, it
        /// closes them and returns 5555. If a row exists, a second query narrows the match to this
        /// computer and process and returns 5114 when this process holds the lock and 5115
        /// otherwise. On that path the second reader and the connection stay open for the caller.
        /// </summary>
        public static int checkLockRecord(SqlUtl_c utlClass, ref DBMSBraranex ObretorDBMS,
            int numLogico, string chiave, string sqlTable)
        {
            string sqlString = "SELECT * FROM LockRecord ";
            sqlString += "WHERE ObretorTable = @ObretorTable";
            sqlString += " AND chiave_record = @chiave";
            // The command is shared with LockRecord, so the INSERT's parameters must be cleared
            // before this query runs.
            ObretorDBMS.Command.Parameters.Clear();
            ObretorDBMS.Command.Parameters.AddWithValue("@ObretorTable", sqlTable ?? "");
            ObretorDBMS.Command.Parameters.AddWithValue("@chiave", chiave ?? "");
            int err = 0;
            TracingInfo_s tracingInfo;
            try
            {
                ObretorDBMS.ExecSql(sqlString);
                // HasRows reports whether any row matched without reading it.
                if (ObretorDBMS.Reader.HasRows)
                {
                    err = 0;
                }
                else
                {
                    err = 5102;
                }
            }
            catch (Exception)
            {
                err = 5555;
            }
            if (err == 5102)
            {
                ObretorDBMS.Reader.Close();
                ObretorDBMS.Connection.Close();
                return 0;
            }
            if (err != 0)
            {
                ObretorDBMS.Reader.Close();
                ObretorDBMS.Connection.Close();
                return err;
            }
            // The reader is closed, but the connection stays open for the second query.
            ObretorDBMS.Reader.Close();

            fillUserTracingInfo(ref ObretorDBMS, out tracingInfo);
            try
            {
                sqlString = "SELECT * FROM LockRecord ";
                sqlString += "WHERE ObretorTable = @ObretorTable";
                sqlString += " AND chiave_record = @chiave";
                // The computer name and process id are written into the text, while the table and
                // key stay parameters.
                sqlString += " AND ClientUserPc = '" + tracingInfo.LocalComputerName + "'";
                sqlString += " AND ClientPid = " + tracingInfo.clientWindowsPid.ToString();
                ObretorDBMS.Command.Parameters.Clear();
                ObretorDBMS.Command.Parameters.AddWithValue("@ObretorTable", sqlTable ?? "");
                ObretorDBMS.Command.Parameters.AddWithValue("@chiave", chiave ?? "");
                ObretorDBMS.ExecSql(sqlString);
                if (ObretorDBMS.Reader.HasRows)
                {
                    err = 5114;
                }
                else
                {
                    err = 5115;
                }

            }
            catch
            {
                err = 5555;
            }
            return err;
        }

        /// <summary>
        /// Returns 0 when the insert succeeds. If it throws, the result comes from checkLockRecord:
        /// 5114, 5115 or 5555. A 0 from checkLockRecord, meaning no row was found, is changed to
        /// 5008, so a failed insert never reports success.
        /// </summary>
        public int LockRecord(int numLogico, string chiave, string sqlTable)
        {
            TracingInfo_s tracingInfo;
            DBMSBraranex ObretorDBMS = new DBMSBraranex();
            ObretorDBMS.ConnectionString = m_connectionString;
            ObretorDBMS.Connection.Open();
            fillUserTracingInfo(ref ObretorDBMS, out tracingInfo);
            ObretorDBMS.Command.Parameters.Clear();
            string sqlString = "INSERT INTO LockRecord ";
            sqlString += " (ObretorTable, chiave_record, LockDateTime, numLogico, ClientUserPc, ClientPid, ";
            // The column list and the values list must both include or both omit the application
            // user, so the same test guards both.
            if (m_ApplicationUserName != "")
            {
                sqlString += "ClientApplicationUser, ";
            }
            sqlString += "ServerInfo, ServerThreadId) ";
            sqlString += "VALUES (@ObretorTable, ";
            sqlString += "@chiave, ";
            sqlString += " NOW(), ";
            // The logical number, computer name, process id and server thread id are written into
            // the text; the table, key, user and server info are parameters.
            sqlString += numLogico.ToString() + ", ";
            sqlString += "'" + tracingInfo.LocalComputerName + "', ";
            sqlString += tracingInfo.clientWindowsPid.ToString() + ", ";
            if (m_ApplicationUserName != "")
            {
                sqlString += "@ClientApplicationUser, ";
                ObretorDBMS.Command.Parameters.AddWithValue("@ClientApplicationUser", m_ApplicationUserName ?? "");
            }
            sqlString += "@ServerInfo, ";
            sqlString += tracingInfo.SqlPid + ")";
            ObretorDBMS.Command.Parameters.AddWithValue("@ObretorTable", sqlTable ?? "");
            ObretorDBMS.Command.Parameters.AddWithValue("@chiave", chiave ?? "");
            ObretorDBMS.Command.Parameters.AddWithValue("@ServerInfo", tracingInfo.SqlHostInfo ?? "");
            int err = 0;
            try
            {
                ObretorDBMS.ExecSqlNonQuery(sqlString);
            }
            catch
            {
                err = 5008;
            }
            if (err == 5008)
            {
                err = checkLockRecord(this, ref ObretorDBMS, numLogico, chiave, sqlTable);
                if (err == 0)
                {
                    err = 5008;
                }
            }
            // Also closes the connection that checkLockRecord leaves open on its 5114 and 5115
            // paths.
            ObretorDBMS.Connection.Close();
            return err; //0 se tutto ok
        }

        /// <summary>
        ///  Restituisce 0 se OK
        /// </summary>
        public int UnLockRecord(int numLogico, String sqlTable)
        {
            string sqlString;
            TracingInfo_s tracingInfo;
            int err = 0;
            DBMSBraranex ObretorDBMS = new DBMSBraranex();
            ObretorDBMS.ConnectionString = m_connectionString;
            ObretorDBMS.Connection.Open();
            fillUserTracingInfo(ref ObretorDBMS, out tracingInfo);
            ObretorDBMS.Command.Parameters.Clear();
            sqlString = "DELETE FROM LockRecord ";
            sqlString += "WHERE ObretorTable = @ObretorTable";
            sqlString += " AND ClientUserPc = '" + tracingInfo.LocalComputerName + "'";
            sqlString += " AND ClientPid = " + tracingInfo.clientWindowsPid.ToString();
            sqlString += " AND numLogico = " + numLogico.ToString();
            ObretorDBMS.Command.Parameters.AddWithValue("@ObretorTable", sqlTable ?? "");
            if (m_ApplicationUserName != "")
            {
                sqlString += " AND ClientApplicationUser = @ClientApplicationUser";
                ObretorDBMS.Command.Parameters.AddWithValue("@ClientApplicationUser", m_ApplicationUserName ?? "");
            }
            try
            {
                ObretorDBMS.ExecSqlNonQuery(sqlString);
            }
            catch
            {
                err = 5555;
            }
            ObretorDBMS.Connection.Close();
            if (err != 0)
            {
                return err;
            }
            return 0;

        }

        /// <summary>
        /// A pid of -1 means the current process. Otherwise, all rows of this computer with that
        /// process id are deleted, whatever their table.
        /// </summary>
        public int UnLockRecordsByPid(int pid)
        {
            string sqlString;
            TracingInfo_s tracingInfo;
            int err = 0;
            DBMSBraranex ObretorDBMS = new DBMSBraranex();
            ObretorDBMS.ConnectionString = m_connectionString;
            ObretorDBMS.Connection.Open();
            fillUserTracingInfo(ref ObretorDBMS, out tracingInfo);
            sqlString = "DELETE FROM LockRecord ";
            sqlString += "WHERE ClientUserPc = '" + tracingInfo.LocalComputerName + "'";
            sqlString += " AND ClientPid = ";
            if (pid == -1)
            {
                sqlString += tracingInfo.clientWindowsPid.ToString();
            }
            else
            {
                sqlString += pid.ToString();
            }
            try
            {
                ObretorDBMS.ExecSqlNonQuery(sqlString);
            }
            catch
            {
                err = 5555;
            }
            ObretorDBMS.Connection.Close();
            if (err != 0)
            {
                return err;
            }
            return 0;                     
        }

        /// <summary>
        /// Escapes backslashes and single quotes with a backslash and limits the output to maxLen
        /// characters, dropping a whole escape sequence rather than splitting it. For example,
        /// "ab'c" with maxLen 3 builds "ab\'" (length 4), removes the last two characters and
        /// returns "ab".
        /// </summary>
        public static string filtraCaratteriStringa(string strIn, int maxLen)
        {
            string result = "";
            int lenChar = 0;
            foreach(char ch in strIn)
            {
                if (ch == '\\')
                {
                    result += "\\\\"; lenChar = 2;
                }
                else if (ch == '\'')
                {
                    result += "\\'"; lenChar = 2;
                }
                else
                {
                    result += ch.ToString(); lenChar = 1;
                }
                if (result.Length > maxLen)
                {
                    return result.Substring(0, result.Length - lenChar);
                }
            }
            return result;
        }
    }
}
