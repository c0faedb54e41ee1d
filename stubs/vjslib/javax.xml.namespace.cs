// Stands in for the J# runtime (vjslib): javax.xml.namespace.QName.
namespace javax.xml.@namespace
{
	public class QName
	{
		private readonly string namespaceURI, localPart;
		public QName(string localPart) : this("", localPart) { }
		/// <summary>
		/// A null localPart is stored as given here, whereas javax.xml.namespace.QName throws
		/// IllegalArgumentException for it; a null namespaceURI becomes the empty string in both.
		/// </summary>
		public QName(string namespaceURI, string localPart) { this.namespaceURI = namespaceURI ?? ""; this.localPart = localPart; }
		public string getNamespaceURI() => namespaceURI;
		public string getLocalPart() => localPart;
		public override bool Equals(object o) => o is QName q && q.namespaceURI == namespaceURI && q.localPart == localPart;
		public override int GetHashCode() => namespaceURI.GetHashCode() ^ (localPart?.GetHashCode() ?? 0);
		public override string ToString() => namespaceURI.Length == 0 ? localPart : "{" + namespaceURI + "}" + localPart;
	}
}
