/*
 * Gives every visit method of IVisitor a default body that only writes a trace line, so a subclass
 * overrides just the element kinds it needs. Each default first checks
 * MainUtils.intTrace.isActivated(). Only when tracing is on does it print the method name, a space
 * and the element's getName(), such as "visitField count" for a field named count. The class keeps
 * no state between calls, so the caller alone decides the order of visits. DFSTraversal extends
 * this class and overrides every method except visitException, adding filtering and recursion.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.model.traversal
{
using MainUtils = com.quavanex.catjwsinfra.catjwsitools.frontend.MainUtils;
[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/model/traversal/IVisitor;")]
public abstract class VisitorBase : IVisitor
{
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitModel(com.quavanex.catjwsinfra.catjwsitools.model.IModel model)
    {
        // The activation check comes first so the message string is built, and getName() called,
        // only while tracing is on; a null model therefore fails here only when tracing is active.
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitModel " + model.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitInterface(com.quavanex.catjwsinfra.catjwsitools.model.IInterface interf)
    {
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitInterface " + interf.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitMethod(com.quavanex.catjwsinfra.catjwsitools.model.IMethod method)
    {
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitMethod " + method.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitParameter(com.quavanex.catjwsinfra.catjwsitools.model.IParameter parameter)
    {
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitParameter " + parameter.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitType(com.quavanex.catjwsinfra.catjwsitools.model.IType type)
    {
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitType " + type.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitStructureType(com.quavanex.catjwsinfra.catjwsitools.model.IStructureType @struct)
    {
        // On a DFSTraversal this body is replaced by an override that does not call it, so no
        // visitStructureType trace line comes from here in that case.
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitStructureType " + @struct.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitField(com.quavanex.catjwsinfra.catjwsitools.model.IField field)
    {
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitField " + field.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitArrayType(com.quavanex.catjwsinfra.catjwsitools.model.IArrayType arrayType)
    {
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitArrayType " + arrayType.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitReplicaType(com.quavanex.catjwsinfra.catjwsitools.model.IReplicaType replicaType)
    {
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitReplicaType " + replicaType.getName());
    }
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void visitException(com.quavanex.catjwsinfra.catjwsitools.model.IException exception)
    {
        // DFSTraversal does not override this method, so a call here on a DFSTraversal only
        // traces: it neither checks the filter nor forwards to the wrapped visitor.
        if (MainUtils.intTrace.isActivated())
            MainUtils.intTrace.println("visitException " + exception.getName());
    }
    
    /// <summary>
    /// Needs no setup because the class declares no fields.
    /// </summary>
    public VisitorBase()
    {
    }
    
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
    [com.ms.vjsharp.cor.JavaFlags(4227077)]
    public virtual object MemberwiseClone()
    {
        // The value returned by ObjectImpl.clone is discarded; the method returns the shallow copy
        // made by base.MemberwiseClone.
        com.ms.vjsharp.lang.ObjectImpl.clone(this);
        return base.MemberwiseClone();
    }
    
    [com.ms.vjsharp.cor.JavaFlags(4227073)]
    public override string ToString()
    {
        // The text comes from ObjectImpl.jloToString, not from the default .NET ToString.
        return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
    }
}
}
