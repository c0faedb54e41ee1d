/*
 * Declares a single keyed property lookup returning an untyped object.
 */
using System;
namespace com.quavanex.selveto.ipdif
{
	public interface IPDAttribute
	{
		Object getProperty(int key);// throws PPRIPDException;
	}
}
