using CompilerException = com.quavanex.catjwsinfra.catjwsitools.frontend.CompilerException;
namespace com.quavanex.catjwsinfra.catjwsitools.model.traversal
{
	/// <summary> This interface is implemented by the visitable objects belonging to an IModel.</summary>
	/// <seealso cref="IVisitor">
	/// </seealso>
	/// <seealso cref="IModel">
	/// </seealso>
	public interface IVisitable
	{
		
		/// <summary> Accepts a visitor. Implementing classes are expected to call back the appropriate
		/// method of the visitor
		/// 
		/// </summary>
		/// <param name="visitor">the visitor</param>
		/// <exception cref="CompilerException">if error has been detected during the visit</exception>
		
		void  acceptVisitor(IVisitor visitor);
	}
}
