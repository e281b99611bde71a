using System;
using System.Data;

namespace SharkNet2cs
{
    /// <summary>
    /// Common part of the hand-written typed DataSet tables (SharkNetIIDataSet, CWDataSet, ...):
    /// the columns given as name/type pairs, Count, a typed indexer and the row type. Each table
    /// adds its NewXRow/AddXRow and builds its own row class.
    /// </summary>
    public abstract class TypedTable<TRow> : TypedTableBase<TRow> where TRow : DataRow
    {
        protected TypedTable(string tableName, params object[] nameTypePairs)
        {
            TableName = tableName;
            for (int i = 0; i < nameTypePairs.Length; i += 2)
            {
                Columns.Add((string)nameTypePairs[i], (Type)nameTypePairs[i + 1]);
            }
        }

        public int Count
        {
            get { return Rows.Count; }
        }

        public TRow this[int index]
        {
            get { return (TRow)Rows[index]; }
        }

        protected override Type GetRowType()
        {
            return typeof(TRow);
        }

        protected override DataTable CreateInstance()
        {
            return (DataTable)Activator.CreateInstance(GetType());
        }
    }
}

namespace SharkNet2cs
{
    /// <summary>
    /// Common part of the typed rows: a typed read of a column that throws StrongTypingException
    /// on DBNull, as generated typed rows do (check IsNull first).
    /// </summary>
    public abstract class TypedRow : DataRow
    {
        protected TypedRow(DataRowBuilder rb) : base(rb) { }

        protected T Get<T>(string column)
        {
            object value = this[column];
            if (value == DBNull.Value)
            {
                throw new StrongTypingException("The value for column '" + column + "' in table '" + Table.TableName + "' is DBNull.", null);
            }
            return (T)value;
        }
    }
}
