// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica), used by 038 Replica2EncoderDecoder.
using com.quavanex.catjsystem.catjsyxmlparser;

namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>SAX handler that builds a <see cref="Replica"/> from the events it receives.</summary>
	public class ReplicaParser : ISaxParser
	{
		/// <summary>
		/// Null until startDocument, or the first startElement or characters call, makes one;
		/// getReplica returns null before that.
		/// </summary>
		private Replica _replica;
		/// <summary>
		/// Elements whose end has not been seen yet; the one on top is the parent of each new
		/// element and text run.
		/// </summary>
		private readonly java.util.Stack _open = new java.util.Stack();
		/// <summary>
		/// Namespace declarations reported before their element starts; the next startElement
		/// copies them into its attributes.
		/// </summary>
		private readonly java.util.ArrayList _pendingPrefixes = new java.util.ArrayList();

		public ReplicaParser()
		{
		}

		public virtual Replica getReplica() => _replica;

		public virtual void startDocument()
		{
			_replica = new Replica();
			// Drops elements left open by an earlier unfinished document, so they cannot become
			// parents in the new tree.
			_open.clear();
		}

		public virtual void endDocument()
		{
			if (_replica != null) _replica.readModel();
		}

		public virtual void startPrefixMapping(string prefix, string uri)
		{
			// Kept as an attribute pair: prefix "a" gives {"xmlns:a", uri}, and a null or empty
			// prefix gives {"xmlns", uri}.
			_pendingPrefixes.add(new string[] { prefix == null || prefix.Length == 0 ? "xmlns" : "xmlns:" + prefix, uri });
		}

		public virtual void endPrefixMapping(string prefix)
		{
		}

		public virtual void startElement(string uri, string localName, string qName, ParserAttributes attributes)
		{
			if (_replica == null) startDocument();
			Replica.Node n = new Replica.Node();
			n.uri = uri;
			// Without a local name the prefix is cut from qName: "a:b" gives "b", and "b" (IndexOf
			// returns -1) stays "b".
			n.localName = localName != null && localName.Length > 0 ? localName : qName.Substring(qName.IndexOf(':') + 1);
			n.qName = qName;
			for (int i = 0; i < _pendingPrefixes.size(); i++)
				n.attributes.add(_pendingPrefixes.get(i));
			_pendingPrefixes.clear();
			for (int i = 0; i < attributes.getLength(); i++)
				n.attributes.add(new string[] { attributes.getQName(i), attributes.getValue(i) });
			// Appended before the push, so the real parent is still on top of the stack.
			append(n);
			_open.push(n);
		}

		public virtual void endElement(string uri, string localName, string qName)
		{
			if (!_open.isEmpty()) _open.pop();
		}

		public virtual void characters(char[] ch, int start, int length)
		{
			if (_replica == null) startDocument();
			string s = new string(ch, start, length);
			java.util.List target = _open.isEmpty() ? _replica.getNodes() : ((Replica.Node)_open.peek()).children;
			// Whitespace between top-level elements is not data.
			if (_open.isEmpty() && s.Trim().Length == 0) return;
			// Adjacent runs merge: "ab" then "c" give one text node "abc". An element in between
			// starts a new text node.
			if (target.size() > 0 && ((Replica.Node)target.get(target.size() - 1)).isText())
				((Replica.Node)target.get(target.size() - 1)).text += s;
			else
			{
				Replica.Node t = new Replica.Node();
				t.text = s;
				target.add(t);
			}
		}

		private void append(Replica.Node n)
		{
			if (_open.isEmpty()) _replica.getNodes().add(n);
			else ((Replica.Node)_open.peek()).children.add(n);
		}

		public virtual string getSchemaLocation() => null;

		public virtual bool isNamespaceAware() => true;
	}
}
