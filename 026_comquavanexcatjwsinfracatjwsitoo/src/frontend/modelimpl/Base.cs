/*
 * Common base for model elements. It holds a QName, documentation, a list of additional
 * documentation and a map of extensions keyed by identifier. Each instance takes its identifier
 * from MainUtils.generateId at construction, so identifiers follow creation order. Instances sort
 * by the string form of their names.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	using javax.xml.@namespace;
	using com.quavanex.catjwsinfra.catjwsitools.frontend;
	using com.quavanex.catjwsinfra.catjwsitools.model;
	using com.quavanex.catjwsinfra.catjwsitools.model.traversal;
	using com.ms.vjsharp.lang;
    using global::java.util;
    using global::java.lang;

    public abstract class Base : Comparable, IModelElement, IVisitable, IIdentified
	{
		public QName _name;
		public Map _extensions;
		public int _id;
		public string _documentation;
		public List _additionalDocummentation;
		public abstract void acceptVisitor(IVisitor visitor);
		public abstract int getCaaLevel();
		public abstract Set getDirectTypes();
		public abstract Set getTypes();
		
		public Base(QName name, string documentation, List additionalDocumentation)
		{
			_name = name;
			_documentation = documentation;
			// A null list becomes an empty one; a non-null list is copied so the caller keeps no
			// handle on internal state.
			_additionalDocummentation = additionalDocumentation == null?new ArrayList():new ArrayList(additionalDocumentation);
			_extensions = new HashMap();
			_id = MainUtils.generateId();
		}
		public virtual int compareTo(object o)
		{
			// Throws on a non-Base argument; the ordering compares the QName text, not the
			// identifiers.
			Base obj = (Base) o;
			return StringImpl.compareTo(getName().ToString(), obj.getName().ToString());
		}
		public virtual QName getName()
		{
			return _name;
		}
		public virtual void setName(QName name)
		{
			_name = name;
		}
		public virtual string getDocumentation()
		{
			return _documentation;
		}
		public virtual List getAdditionalDocumentation()
		{
			// Returns a copy, so callers cannot change the stored list.
			return new ArrayList(_additionalDocummentation);
		}
		public virtual IModelExtension getExtension(string identifier)
		{
			return (IModelExtension) _extensions.get(identifier);
		}
		public virtual List getExtensions()
		{
			return new ArrayList(_extensions.values());
		}
		/// <summary>
		/// A second add with the same identifier replaces the earlier extension. getExtension casts
		/// the stored value to IModelExtension, so other object types fail when read back.
		/// </summary>
		public virtual void addExtension(string identifier, object extension)
		{
			_extensions.put(identifier, extension);
		}
		public virtual int getIdentifier()
		{
			return _id;
		}
	}
}
