/*
 * Declares the callbacks for walking the model, one visit method per element kind: the model,
 * interfaces, methods, parameters, fields, exceptions and the type kinds (plain, structure, array
 * and replica). An implementation is handed to IVisitorTraveral.traverse with an IVisitable root.
 */
using com.ms.vjsharp.cor;
using com.quavanex.catjwsinfra.catjwsitools.frontend;

namespace com.quavanex.catjwsinfra.catjwsitools.model.traversal
{
	/// <summary>
	/// Marks the type for the J# runtime as a Java interface, so Java-language code can implement
	/// it.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IVisitor
	{
		/// <summary>
		/// Records CompilerException as the checked exception this visit may throw. Every visit
		/// method carries the same declaration.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitModel(IModel model);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitInterface(IInterface interf);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitMethod(IMethod method);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitParameter(IParameter parameter);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitField(IField field);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitException(IException exception);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitType(IType type);
		
		/// <summary>
		/// The @ escapes the C# keyword struct so the parameter can keep that name.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitStructureType(IStructureType @struct);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitArrayType(IArrayType arrayType);
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		void  visitReplicaType(IReplicaType replicaType);
	}
}
