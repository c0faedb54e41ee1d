/*
 * Declares the entry point that walks from an IVisitable root, giving elements to an IVisitor.
 */
using com.ms.vjsharp.cor;
using com.quavanex.catjwsinfra.catjwsitools.frontend;

namespace com.quavanex.catjwsinfra.catjwsitools.model.traversal
{
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IVisitorTraveral
	{
		/// <summary>
		/// Carries the same CompilerException declaration as the visit methods.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  traverse(IVisitable root, IVisitor visitor);
	}
}
