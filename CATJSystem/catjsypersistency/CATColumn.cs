// Part of the maker's framework, used by 016.
namespace com.quavanex.catjsystem.catjsypersistency
{
	/// <summary>A column of a <see cref="CATTable"/>.</summary>
	public class CATColumn
	{
		private readonly string _name;
		public CATColumn(string name) { _name = name; }
		public virtual string getName() => _name;
		/// <summary>Whether the value fits the column (see the string column's length).</summary>
		public virtual bool accepts(object value) => true;
	}

	/// <summary>A text column of at most <c>maxLength</c> characters.</summary>
	public class CATColumnString : CATColumn
	{
		private readonly int _maxLength;
		public CATColumnString(string name, int maxLength) : base(name) { _maxLength = maxLength; }
		public virtual int getMaxLength() => _maxLength;
		public override bool accepts(object value) => value == null || (value is string s && s.Length <= _maxLength);
	}

	/// <summary>A column holding bytes or any serializable value.</summary>
	public class CATColumnBlob : CATColumn
	{
		public CATColumnBlob(string name) : base(name) { }
	}
}
