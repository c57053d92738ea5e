// Stand-in for System.Data.OleDb.OleDbDataAdapter and OleDbCommandBuilder with the Jet OLE DB
// provider: Fill, FillSchema and Update come from System.Data's DbDataAdapter, the INSERT, UPDATE and
// DELETE commands from its DbCommandBuilder, on the commands of this stand-in ("?" parameters).
using System;
using System.Data;
using System.Data.Common;

namespace OleDbStandIn
{
    public sealed class OleDbDataAdapter : DbDataAdapter
    {
        /// <summary>
        /// An internal delegate takes the place of OleDbDataAdapter's public RowUpdating event, so
        /// code outside this assembly cannot subscribe to it.
        /// </summary>
        internal Action<RowUpdatingEventArgs> RowUpdating;

        public OleDbDataAdapter()
        {
        }

        public OleDbDataAdapter(OleDbCommand selectCommand)
        {
            SelectCommand = selectCommand;
        }

        public new OleDbCommand SelectCommand
        {
            get { return (OleDbCommand)base.SelectCommand; }
            set { base.SelectCommand = value; }
        }

        public new OleDbCommand InsertCommand
        {
            get { return (OleDbCommand)base.InsertCommand; }
            set { base.InsertCommand = value; }
        }

        public new OleDbCommand UpdateCommand
        {
            get { return (OleDbCommand)base.UpdateCommand; }
            set { base.UpdateCommand = value; }
        }

        public new OleDbCommand DeleteCommand
        {
            get { return (OleDbCommand)base.DeleteCommand; }
            set { base.DeleteCommand = value; }
        }

        protected override void OnRowUpdating(RowUpdatingEventArgs value)
        {
            RowUpdating?.Invoke(value);
        }
    }

    public sealed class OleDbCommandBuilder : DbCommandBuilder
    {
        public OleDbCommandBuilder(OleDbDataAdapter adapter)
        {
            DataAdapter = adapter;
        }

        public new OleDbDataAdapter DataAdapter
        {
            get { return (OleDbDataAdapter)base.DataAdapter; }
            set { base.DataAdapter = value; }
        }

        public new OleDbCommand GetInsertCommand()
        {
            return (OleDbCommand)base.GetInsertCommand();
        }

        public new OleDbCommand GetUpdateCommand()
        {
            return (OleDbCommand)base.GetUpdateCommand();
        }

        public new OleDbCommand GetDeleteCommand()
        {
            return (OleDbCommand)base.GetDeleteCommand();
        }

        protected override void ApplyParameterInfo(DbParameter parameter, DataRow row, StatementType statementType, bool whereClause)
        {
            ((OleDbParameter)parameter).OleDbType = OleDbParameter.TypeOf(row["DataType"] as Type);
        }

        protected override string GetParameterName(int parameterOrdinal)
        {
            return "p" + parameterOrdinal;
        }

        protected override string GetParameterName(string parameterName)
        {
            return parameterName;
        }

        protected override string GetParameterPlaceholder(int parameterOrdinal)
        {
            return "?";
        }

        /// <summary>Called by the DataAdapter setter: first for the adapter it leaves, then for the new one.</summary>
        protected override void SetRowUpdatingHandler(DbDataAdapter adapter)
        {
            OleDbDataAdapter oleDbAdapter = (OleDbDataAdapter)adapter;
            if (adapter == base.DataAdapter)
            {
                oleDbAdapter.RowUpdating -= RowUpdatingHandler;
            }
            else
            {
                oleDbAdapter.RowUpdating += RowUpdatingHandler;
            }
        }
    }
}
