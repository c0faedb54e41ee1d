using System;

namespace com.quavanex.selveto.ipdif
{
	/// <summary>Creation Date: 2/18/2000 3:21:19 PM
	/// Query objects in a IPD database
	/// </summary>
    public interface IPDQuery {
		/// <summary>
		/// A query is built by calling resetSearch, then setSearchTable, then one
		/// setSearchAttribute per condition, and finally getSearchResult. Each condition uses an
		/// SO_ operator and an SC_ catenation.
		/// </summary>
		void resetSearch(int conditiononly);// throws PPRIPDException;
		void setSearchTable(String tablename);// throws PPRIPDException;
		void setSearchAttribute(String attrname, int searchop, Object searchcrit, int searchcatenation);// throws PPRIPDException;
		void setSearchCatenation(int searchcatenation);// throws PPRIPDException;
		java.util.Enumeration getSearchResult();// throws PPRIPDException;
		void setSubQuery(String attrname, int searchop, IPDQuery query, int searchcatenation);// throws PPRIPDException;

		/// <summary>
		/// SO_Equal through SO_GreaterThanOrEqual are values from 1 to 6 in the low three bits.
		/// CaseSensitive (0x08) and WithoutTime (0x10) are flags OR-ed onto them, for example
		/// SO_Equal | SO_CaseSensitive = 0x09.
		/// </summary>

		/// <summary>
		/// The catenation values are bit flags, so brackets can be combined with a logical
		/// operator. For example, SC_And | SC_OpenBracket = 0x05.
		/// </summary>

		/// <summary>
		/// getObjectById has two overloads: one takes a uuid together with its table, and the other
		/// takes a single oid.
		/// </summary>
		IPDBaseDataObject getObjectById(String uuid, String tablename);// throws PPRIPDException;
		IPDBaseDataObject getObjectById(String oid); // throws PPRIPDException;
	}

	/// <summary>The constants of IPDQuery (interface constants do not compile on net48).</summary>
	public static class IPDQuery_Fields
	{
		public const int SO_Equal = 0x01;
		public const int SO_NotEqual = 0x02;
		public const int SO_LessThan = 0x03;
		public const int SO_LessThanOrEqual = 0x04;
		public const int SO_GreaterThan = 0x05;
		public const int SO_GreaterThanOrEqual = 0x06;
		public const int SO_CaseSensitive = 0x08;
		public const int SO_WithoutTime = 0x10;
		public const int SC_NoCatenation = 0x00;
		public const int SC_And = 0x01;
		public const int SC_Or = 0x02;
		public const int SC_OpenBracket = 0x04;
		public const int SC_CloseBracket = 0x08;
		public const int SC_ExclusiveOr = 0x10;
		public const int SC_OnlyInQueryBefore = 0x20;
	}
}
