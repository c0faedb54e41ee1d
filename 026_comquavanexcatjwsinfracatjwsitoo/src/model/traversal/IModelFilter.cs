using IModelElement = com.quavanex.catjwsinfra.catjwsitools.model.IModelElement;
namespace com.quavanex.catjwsinfra.catjwsitools.model.traversal
{
	/// <summary> This interface is implemented by model filters. A model filter defines
	/// whether or not a model element should be visited during the traversal.
	/// A filter has to be used along with a concrete model traverser</summary>
	/// <seealso cref="NestedModelTraverser">
	/// </seealso>
	/// <seealso cref="INestedVisitor">
	/// </seealso>
	public interface IModelFilter
	{
		
		/// <summary> Queries whether or not the element should be visited</summary>
		bool acceptElement(IModelElement element);
	}
}
