// Part of the maker's framework (com.quavanex.catjsystem), used by 038 encoders.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// Hands out prefixes for namespaces while a document is written. The first reference to a
	/// namespace (ref count 1) is where the writer declares it; each dereference undoes one reference
	/// and the namespace is forgotten when its count falls to zero. The XML Schema instance and
	/// XML Schema namespaces always get the prefixes "xsi" and "xsd"; others get "ns1", "ns2", ...
	/// </summary>
	public class NamespaceRegistry
	{
		private readonly java.util.HashMap _references = new java.util.HashMap();
		private int _counter = 0;

		public class Reference
		{
			private readonly string _prefix;
			internal int _refCount;
			public Reference(string prefix) { _prefix = prefix; }
			public virtual string getPrefix() => _prefix;
			public virtual int getRefCount() => _refCount;
		}

		public NamespaceRegistry()
		{
		}

		public virtual Reference referenceNamespace(string namespaceURI)
		{
			Reference r = (Reference)_references.get(namespaceURI);
			if (r == null)
			{
				string prefix;
				if ("http://www.w3.org/2001/XMLSchema-instance".Equals(namespaceURI)) prefix = "xsi";
				else if ("http://www.w3.org/2001/XMLSchema".Equals(namespaceURI)) prefix = "xsd";
				else prefix = "ns" + (++_counter);
				r = new Reference(prefix);
				_references.put(namespaceURI, r);
			}
			r._refCount++;
			return r;
		}

		public virtual void dereferenceNamespace(string namespaceURI)
		{
			Reference r = (Reference)_references.get(namespaceURI);
			if (r != null && --r._refCount <= 0)
				_references.remove(namespaceURI);
		}

		/// <summary>Number of namespaces currently referenced.</summary>
		public virtual int getReferencedNamespaceCount() => _references.size();
	}
}
