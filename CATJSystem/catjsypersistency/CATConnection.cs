// Part of the maker's framework, used by 016.
namespace com.quavanex.catjsystem.catjsypersistency
{
	/// <summary>
	/// A connection to one of the databases of <see cref="CATPersistencyManager"/>. Rows are arrays of
	/// values in the column order of their <see cref="CATTable"/>; selections and deletions match rows
	/// whose named columns equal the given values. Tables are created on first use.
	/// </summary>
	public class CATConnection
	{
		private readonly string _name;
		private readonly java.util.HashMap _tables;   // table name -> java.util.Vector of object[]

		internal CATConnection(string name, java.util.HashMap tables)
		{
			_name = name;
			_tables = tables;
		}

		public virtual string getName() => _name;

		/// <summary>Throws when the connection is not usable.</summary>
		public virtual void check()
		{
			if (_tables == null)
				throw new java.lang.IllegalStateException("Connection " + _name + " is closed");
		}

		private java.util.Vector rows(CATTable table)
		{
			lock (_tables)
			{
				java.util.Vector rows = (java.util.Vector)_tables.get(table.getName());
				if (rows == null) _tables.put(table.getName(), rows = new java.util.Vector());
				return rows;
			}
		}

		public virtual void insert(CATTable table, object[] values)
		{
			CATColumn[] columns = table.getColumns();
			if (values.Length != columns.Length)
				throw new java.lang.IllegalArgumentException("Table " + table.getName() + " has " + columns.Length + " columns");
			for (int i = 0; i < columns.Length; i++)
				if (!columns[i].accepts(values[i]))
					throw new java.lang.IllegalArgumentException("Value too long for column " + columns[i].getName());
			java.util.Vector rows = this.rows(table);
			lock (rows) rows.addElement(values.Clone());
		}

		/// <summary>The rows whose named columns hold the given values (all rows when no name is given).</summary>
		public virtual java.util.Vector select(CATTable table, string[] fieldNames, object[] fieldValues)
		{
			java.util.Vector result = new java.util.Vector();
			java.util.Vector rows = this.rows(table);
			lock (rows)
				for (int r = 0; r < rows.size(); r++)
					if (matches(table, (object[])rows.elementAt(r), fieldNames, fieldValues))
						result.addElement(((object[])rows.elementAt(r)).Clone());
			return result;
		}

		/// <summary>Deletes the matching rows and returns how many were deleted.</summary>
		public virtual int delete(CATTable table, string[] fieldNames, object[] fieldValues)
		{
			int count = 0;
			java.util.Vector rows = this.rows(table);
			lock (rows)
				for (int r = rows.size() - 1; r >= 0; r--)
					if (matches(table, (object[])rows.elementAt(r), fieldNames, fieldValues))
					{
						rows.removeElementAt(r);
						count++;
					}
			return count;
		}

		private static bool matches(CATTable table, object[] row, string[] fieldNames, object[] fieldValues)
		{
			for (int i = 0; fieldNames != null && i < fieldNames.Length; i++)
				if (!object.Equals(row[table.indexOf(fieldNames[i])], fieldValues[i]))
					return false;
			return true;
		}
	}
}
