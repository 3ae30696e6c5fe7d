/*
 * Wraps one MySQL connection, one command, one data adapter and the latest data reader, so callers
 * run all their statements through a single shared object. Setting ConnectionString configures the
 * connection and attaches it to the command, so it has to happen before any execution method is
 * called. Each execution method opens the connection if it is closed and first closes any reader
 * still open, because a MySQL connection cannot run a new command while a reader is open. ExecSql
 * leaves its rows in Reader, while Sql2Table, ExecSqlNonQuery and ExecSqlScalar return their
 * results directly.
 */
using System;
using System.Data.SqlClient;
using System.Data;
using MySql.Data.MySqlClient;
namespace BraraNex.ObretorFoundations
{
    /// <summary>
    /// Selects the database kind; GlobalSetting.ConnectionString builds a non-empty string only for
    /// GE_FD_MYSQL.
    /// </summary>
    public enum enum_FornitoriDatiReadOnly
    {
        GE_FD_MSSQL = 2,
        GE_FD_MYSQL = 1
    }
    public class DBMSBraranex
    {
        
        
        private string mConnectionString = "";
        private MySqlConnection mConnection = new MySqlConnection();
        private MySqlCommand mCommand = new MySqlCommand();
        private MySqlDataAdapter mDataAdapter = new MySqlDataAdapter();
        /// <summary>
        /// Null until the first ExecSql call; after that it holds the last reader, open or closed.
        /// </summary>
        private MySqlDataReader mReader;
        private string mSqlText = "";

        public DBMSBraranex()
        {

        }

        public string SqlText
        {
            get { return mSqlText; }
            set { mSqlText = value; }
        }

        public string ConnectionString
        {
            get { return mConnectionString; }
            set
            {
                mConnectionString = value;
                // Reads back through the property, which returns the value just stored in
                // mConnectionString.
                mConnection.ConnectionString = ConnectionString;
                mCommand.Connection = mConnection;
            }
        }

        public MySqlDataAdapter DataAdapter
        {
            get { return mDataAdapter; }
        }

        public MySqlConnection Connection
        {
            get { return mConnection; }
        }

        public MySqlCommand Command
        {
            get { return mCommand; }
        }
        public MySqlDataReader Reader
        {
            get { return mReader; }
        }

        /// <summary>
        /// Opens only from the Closed state; a connection in any other state is left untouched.
        /// </summary>
        public void checkConn()
        {
            if (mConnection.State == ConnectionState.Closed)
            {
                mConnection.Open();
            }
        }
        
        /// <summary>
        /// Executes a Select
        /// </summary>
        public int ExecSql(string SqlString)
        {
            checkConn();
            // Stores the text in SqlText so the parameterless overload executes it; SqlText keeps
            // it for later calls.
            SqlText = SqlString;
            return ExecSql();
        }
        
        /// <summary>
        /// Executes a Select
        /// </summary>
        public int ExecSql()
        {
            checkConn();
            // The previous reader must be closed before the shared command runs again on the same
            // connection.
            if (mReader != null && !mReader.IsClosed)
            {
                mReader.Close();
            }
            Command.CommandText = SqlText;
            // The new reader replaces mReader and stays open until the next execution closes it or
            // the caller closes Reader.
            mReader = Command.ExecuteReader();
            // Returns the reader's Depth, not a row or field count; callers read the rows through
            // Reader.
            return mReader.Depth;
        }

        /// <summary>
        /// Esegue una select, e poi riempe una dataTable.
        /// </summary>
        public int Sql2Table(ref DataTable Tabella)
        {
            checkConn();
            if (mReader != null && !mReader.IsClosed)
            {
                mReader.Close();
            }
            Command.CommandText = SqlText;
            // The shared command becomes the adapter's select command, so any parameters already
            // on Command also apply here.
            DataAdapter.SelectCommand = Command;
            // Fill returns the number of rows added to Tabella.
            return DataAdapter.Fill(Tabella);
        }

        /// <summary>
        /// Executes a command that doesn't return rows
        /// </summary>
        public int ExecSqlNonQuery(string SqlString)
        {
            checkConn();
            if (mReader != null && !mReader.IsClosed)
            {
                mReader.Close();
            }
            // Takes the text straight from the argument and leaves SqlText unchanged; parameters
            // already on Command stay attached.
            mCommand.CommandText = SqlString;
            return Command.ExecuteNonQuery();
        }

        /// <summary>
        /// Esegue una query ceh ritorna un valore scalare
        /// </summary>
        public uint ExecSqlScalar(string SqlString)
        {
            checkConn();
            if (mReader != null && !mReader.IsClosed)
            {
                mReader.Close();
            }
            mCommand.CommandText = SqlString;
            object valore = mCommand.ExecuteScalar();
            // A database NULL gives 0, and so does a query with no rows, because
            // Convert.ToUInt32(null) returns 0. Negative or non-numeric results throw.
            return valore is DBNull ? 0 : System.Convert.ToUInt32(valore);
        }



    }
}
