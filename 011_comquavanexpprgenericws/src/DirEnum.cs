/*
 * Normalises a direction string to one of three constants, From, To or FromTo, and keeps the
 * chosen constant for getDirection.
 */
using System;
using com.quavanex.pprgenericws;
using com.ms.vjsharp.lang;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("4cbf0140-0692-4fdf-88e0-6500189238bb")]
	public class DirEnum
	{
		public const string FromDirection = "From";
		public const string ToDirection = "To";
		public const string FromToDirections = "FromTo";
		private string _Direction;
		
		public DirEnum()
		{
		}
		
		public DirEnum(string iDir)
		{
			setDirection(iDir);
		}
		
		public virtual string getDirection()
		{
			return _Direction;
		}
		
		public virtual void  setDirection(string iValue)
		{
			// Null and any string that compares unequal to both "From" and "FromTo" become "To",
			// so "Both" is stored as "To"; the parameterless constructor skips this and leaves
			// _Direction null.
			if (iValue == null)
				_Direction = ToDirection;
			else if (StringImpl.compareTo(iValue, FromDirection) == 0)
				_Direction = FromDirection;
			else if (StringImpl.compareTo(iValue, FromToDirections) == 0)
				_Direction = FromToDirections;
			else
				_Direction = ToDirection;
		}
	}
}
