// Stand-in for the ADODB COM library (Windows-only, not served): the called members of a connection. It keeps the
// connection string and the transaction level; the Jet engine that would run its SQL is not to be had, so Execute refuses.
using System;

namespace ADODB
{
    public interface _Connection
    {
        int BeginTrans();
        void CommitTrans();
        void RollbackTrans();
    }

    public interface Connection : _Connection
    {
        string ConnectionString { get; }
        int State { get; }
        void Open(string connectionString, string userID, string password, int options);
        void Close();
        object Execute(string commandText, out object recordsAffected, int options);
    }

    public class ConnectionClass : Connection
    {
        private int m_iTransactionLevel;
        public string ConnectionString { get; private set; }
        public int State { get; private set; }

        public void Open(string connectionString, string userID, string password, int options)
        {
            ConnectionString = connectionString;
            State = 1;
        }

        public void Close()
        {
            if (State == 0) throw new InvalidOperationException("Operation is not allowed when the object is closed.");
            State = 0;
            m_iTransactionLevel = 0;
        }

        public int BeginTrans() => ++m_iTransactionLevel;

        public void CommitTrans()
        {
            if (m_iTransactionLevel == 0) throw new InvalidOperationException("No transaction is active.");
            m_iTransactionLevel--;
        }

        public void RollbackTrans() => CommitTrans();

        public object Execute(string commandText, out object recordsAffected, int options)
        {
            throw new NotSupportedException("ADODB stand-in: no Jet engine to run \"" + commandText + "\".");
        }
    }
}
