// Part of the maker's framework, used by 016.
namespace com.quavanex.catjsystem.catjsypersistency
{
	/// <summary>The description of a table: its name and columns.</summary>
	public class CATTable
	{
		private readonly string _name;
		private readonly CATColumn[] _columns;

		public CATTable(string name, CATColumn[] columns)
		{
			_name = name;
			_columns = columns;
		}

		public virtual string getName() => _name;
		public virtual CATColumn[] getColumns() => _columns;

		public virtual int indexOf(string columnName)
		{
			for (int i = 0; i < _columns.Length; i++)
				if (_columns[i].getName().Equals(columnName)) return i;
			throw new java.lang.IllegalArgumentException("No column " + columnName + " in table " + _name);
		}
	}
}
