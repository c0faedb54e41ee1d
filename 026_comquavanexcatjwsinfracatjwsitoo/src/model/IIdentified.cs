namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	/// <summary> </summary>
	public interface IIdentified
	{
		
		/*@ThrowsAll@{Returned=(1;int);
		ReturnValue=getIdentifier();}@*/
		
		/// <summary>* Gets the identifier of this element</summary>
		int getIdentifier();
	}
}
