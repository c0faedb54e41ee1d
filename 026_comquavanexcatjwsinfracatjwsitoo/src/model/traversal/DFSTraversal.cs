namespace com.quavanex.catjwsinfra.catjwsitools.model.traversal
{
/// <summary> Default traversal of the model that: * - visits each element exactly one time * -
/// respects the containement behaviour : visits contained elements after containter elements </summary>
[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/model/traversal/IVisitorTraveral;")]
public class DFSTraversal : VisitorBase, IVisitorTraveral
{ 
    /// <summary>
    /// This field and _filter hold the state of the current traversal. They are overwritten on each
    /// traverse call, so a single instance cannot run two traversals at once or nested.
    /// </summary>
    [com.ms.vjsharp.cor.JavaFlags(0)]
    public com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitor _visitor;
    [com.ms.vjsharp.cor.JavaFlags(0)]
    public com.quavanex.catjwsinfra.catjwsitools.model.traversal.IModelFilter _filter;
    
    public DFSTraversal():base()
    {
    }
    
    /// <summary> Traverse Model and invoke the correct methods on visitor for each element </summary>
    /// <param name="root">
    /// the  root of the graph. </param>
    /// <param name="visitor">
    /// the visitor to invoke. </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void  traverse(com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable root, com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitor visitor)
    {
        this._visitor = visitor;
        // Clears any filter left over from an earlier filtered traverse on this instance. Without
        // this line, the unfiltered overload would still apply the old filter.
        this._filter = null;
        // Double dispatch: the root calls back the matching visitX on this object, and that method
        // forwards the call to _visitor and then descends.
        root.acceptVisitor(this);
    }
    
    /// <summary> Traverse Model and invoke the correct methods on visitor for each element
    /// respecting the filter.
    /// </summary>
    /// <param name="root">
    /// the  root of the graph.
    /// </param>
    /// <param name="visitor">
    /// the visitor to invoke.
    /// </param>
    /// <param name="filter">
    /// the accepter.
    /// </param>
    /// <exception cref="CompilerException">
    /// </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public virtual void  traverse(com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable root, com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitor visitor, 
        com.quavanex.catjwsinfra.catjwsitools.model.traversal.IModelFilter filter)
    {
        this._visitor = visitor;
        this._filter = filter;
        root.acceptVisitor(this);
    }
    
    /// <summary> Default visitModel method
    /// </summary>
    /// <param name="model">
    /// the visited model elemnt
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitModel(com.quavanex.catjwsinfra.catjwsitools.model.IModel model)
    {
        // Unlike the container methods below, a rejected model still has its types, exceptions and
        // interfaces walked. Only the visitor call for the model itself is skipped.
        if (this._filter == null || this._filter.acceptElement(model))
            _visitor.visitModel(model);
        // The fixed order is types, then exceptions, then interfaces. Visitors can rely on seeing
        // every type before any interface or method. Iteration order within each set is whatever
        // the set provides.
        java.util.Iterator iter;
        java.util.Set types = model.getTypes();
        iter = types.iterator();
        while (iter.hasNext())
        {
            com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable c = (com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable) iter.next();
            c.acceptVisitor(this);
        }
        java.util.Set exceptions = model.getExceptions();
        iter = exceptions.iterator();
        while (iter.hasNext())
        {
            com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable c = (com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable) iter.next();
            c.acceptVisitor(this);
        }
        java.util.Set interfaces = model.getInterfaces();
        iter = interfaces.iterator();
        while (iter.hasNext())
        {
            com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable c = (com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable) iter.next();
            c.acceptVisitor(this);
        }
    }
    
    /// <summary> Default visitInterface method.</summary>
    /// <param name="interf">
    /// the visited element
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitInterface(com.quavanex.catjwsinfra.catjwsitools.model.IInterface interf)
    {
        // A rejected interface prunes its whole subtree, so none of its methods or parameters
        // reach the visitor, even if the filter would accept them.
        if (this._filter == null || this._filter.acceptElement(interf))
        {
            _visitor.visitInterface(interf);
            java.util.List list = interf.getMethods();
            // The size is read once before the loop, so the list must not change size while the
            // visit is in progress.
            for (int i = 0, size = list.size(); i < size; i++)
            {
                com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable c = (com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable) list.get(i);
                c.acceptVisitor(this);
            }
        }
    }
    
    /// <summary> Default visitMethod method
    /// </summary>
    /// <param name="method">
    /// the visited element
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitMethod(com.quavanex.catjwsinfra.catjwsitools.model.IMethod method)
    {
        // A rejected method also hides its parameters. The return parameter and exceptions are not
        // descended into from here.
        if (this._filter == null || this._filter.acceptElement(method))
        {
            _visitor.visitMethod(method);
            java.util.List list = method.getParameters();
            for (int i = 0, size = list.size(); i < size; i++)
            {
                com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable c = (com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable) list.get(i);
                c.acceptVisitor(this);
            }
        }
    }
    
    /// <summary> Default visitParameter method
    /// </summary>
    /// <param name="parameter">
    /// the visited parameter type
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitParameter(com.quavanex.catjwsinfra.catjwsitools.model.IParameter parameter)
    {
        // Parameters are leaves here. Their types are not descended into, because types are
        // reached only from the model.
        if (this._filter == null || this._filter.acceptElement(parameter))
            _visitor.visitParameter(parameter);
    }
    
    /// <summary> Default visitType method
    /// </summary>
    /// <param name="type">
    /// the visited element
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitType(com.quavanex.catjwsinfra.catjwsitools.model.IType type)
    {
        if (this._filter == null || this._filter.acceptElement(type))
            _visitor.visitType(type);
    }
    
    /// <summary> Default visitStructureType method
    /// </summary>
    /// <param name="struct">
    /// the visited element
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitStructureType(com.quavanex.catjwsinfra.catjwsitools.model.IStructureType @struct)
    {
        // A rejected structure prunes its fields. Otherwise the fields are visited in list order,
        // after the structure itself.
        if (this._filter == null || this._filter.acceptElement(@struct))
        {
            _visitor.visitStructureType(@struct);
            java.util.List list = @struct.getFields();
            for (int i = 0, size = list.size(); i < size; i++)
            {
                com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable c = (com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitable) list.get(i);
                c.acceptVisitor(this);
            }
        }
    }
    
    /// <summary> Default visitField method
    /// </summary>
    /// <param name="field">
    /// the visited element
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitField(com.quavanex.catjwsinfra.catjwsitools.model.IField field)
    {
        if (this._filter == null || this._filter.acceptElement(field))
            _visitor.visitField(field);
    }
    
    /// <summary> Default visitArrayType method
    /// </summary>
    /// <param name="arrayType">
    /// the visited element
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitArrayType(com.quavanex.catjwsinfra.catjwsitools.model.IArrayType arrayType)
    {
        // Array and replica types are leaves here, so their element types are not visited from
        // this point.
        if (this._filter == null || this._filter.acceptElement(arrayType))
            _visitor.visitArrayType(arrayType);
    }
    
    /// <summary> Default visitReplicaType method
    /// </summary>
    /// <param name="replicaType">
    /// the visited element
    /// </param>
    /// <exception cref="CompilerException"> </exception>
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
    public override void  visitReplicaType(com.quavanex.catjwsinfra.catjwsitools.model.IReplicaType replicaType)
    {
        if (this._filter == null || this._filter.acceptElement(replicaType))
            _visitor.visitReplicaType(replicaType);
    }
}
}
