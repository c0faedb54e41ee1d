namespace com.quavanex.catjwsinfra.catjwsitype
{
	/// <summary>
	/// Marker of the out-parameter holders (a Java interface: callers declare it with
	/// JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitype/Holder;")). Every holder keeps its
	/// value in a public field <c>value</c> reached through getValue/setValue, which the
	/// frontends and the CLR bridge find by reflection.
	/// </summary>
	public interface Holder
	{
	}
}
