/*
 * Implementation of an array model type. It wraps an element type and a non-empty list of
 * dimensions. Each instance takes a number from the class-wide counter id, and that number alone
 * drives equals and GetHashCode. Setting the element type also registers the array as a referent
 * of that element type. Its direct types and CAA level come from the element type.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
    using com.quavanex.catjwsinfra.catjwsitools.frontend;
    using com.quavanex.catjwsinfra.catjwsitools.model;
    using com.quavanex.catjwsinfra.catjwsitools.model.traversal;
    using global::java.lang;
    using global::java.util;
    using javax.xml.@namespace;

    public class ArrayType : TypeBase, IArrayType
    {
	    public static int id;
	    public IType _elementType;
	    public List _dimensions;
	    public int _id;
	    public string _elementName;
	    /// <summary>
	    /// Chains to the main constructor and then sets the element type, so the element-type
	    /// checks and referent registration apply here too.
	    /// </summary>
	    public ArrayType(QName name, List dimensions, IType elementType, string elementName, string documentation) : this(name, documentation, null, dimensions, elementName)
	    {
		    setElementType(elementType);
	    }
	    /// <summary>
	    /// Leaves the element type null until setElementType is called; getCaaLevel needs it set
	    /// first.
	    /// </summary>
	    public ArrayType(QName name, List dimensions, string elementName) : this(name, null, null, dimensions, elementName)
	    {
	    }
	    public ArrayType(QName name, string documentation, List additionalDocumentation, List dimensions, string elementName) : base(name, documentation, additionalDocumentation)
	    {
		    // An empty dimension list is rejected; the list is copied, so later changes by the
		    // caller do not affect this array.
		    if (dimensions.size() == 0)
		    {
			    throw new FrontendException("No array dimensions specified");
		    }
		    _dimensions = new ArrayList(dimensions);
		    var newId = ArrayType.id;
		    ArrayType.id = newId + 1;
			_id = newId;
		    _elementName = elementName;
	    }
	    public virtual bool equals(ArrayType o)
	    {
		    // Two arrays are equal only when they are the same numbered instance, even if their
		    // name, dimensions and element type match.
		    if (o is ArrayType)
		    {
			    return _id == o._id;
		    }
		    return false;
	    }
	    public override int GetHashCode()
	    {
		    return _id;
	    }
	    public virtual List getDimensions()
	    {
		    return _dimensions;
	    }
	    public virtual IType getElementType()
	    {
		    return _elementType;
	    }
	    public virtual void setElementType(IType elementType)
	    {
		    // Replica element types are rejected. The element type must be a TypeBase, because of
		    // the cast used to register the referent.
		    if (elementType is ReplicaType)
		    {
			    throw new FrontendException("Arrays of com.quavanex.catjsystem.catjsyreplica.Replica are not supported");
		    }
		    _elementType = elementType;
		    ((TypeBase) _elementType).addReferent(this);
	    }
	    public override Set getDirectTypes()
	    {
		    Set types = new HashSet();
		    types.add(_elementType);
		    return types;
	    }
	    public override void acceptVisitor(IVisitor visitor)
	    {
		    visitor.visitArrayType(this);
	    }
	    public virtual string getElementName()
	    {
		    return _elementName;
	    }
	    public override int getCaaLevel()
	    {
		    return _elementType.getCaaLevel();
	    }
    }
}
