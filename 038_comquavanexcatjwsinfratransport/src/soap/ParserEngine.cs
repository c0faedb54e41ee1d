/*
 * Drives SAX decoding of a SOAP message into objects. The engine is itself the SAX handler and
 * forwards each event to the parser on top of a stack. It starts with a Startup entry whose first
 * child element gets an envelope decoder built on the request. Decoders return child parsers from
 * startSubElement, which are pushed and popped as elements open and close. The engine also serves
 * as the decoding context that all decoders share: a current-object slot, class and
 * array/structure stacks, lookup of a codec by class, and tables that resolve href/id references.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyxmlparser;
using System.ComponentModel;


namespace com.quavanex.catjwsinfra.transport.soap
{
[com.ms.vjsharp.cor.JavaInterfaces("2;com/quavanex/catjsystem/catjsyxmlparser/ISaxParser;com/quavanex/catjwsinfra/transport/soap/IDecodingContext;")]
public class ParserEngine : ISaxParser, IDecodingContext
{
	/// <summary>
	/// Only written to when the legacy Replica class cannot be loaded while the codec table is
	/// built.
	/// </summary>
	private static CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(ParserEngine));
	
	/// <summary>
	/// Handed out unchanged through getServiceDescriptor.
	/// </summary>
	private InterfaceDescriptor _descriptor;
	/// <summary>
	/// Read only by Startup, which passes it to the envelope decoder for the outermost element.
	/// </summary>
	private Envelope _request;
	
	/// <summary>
	/// Holds one entry per open element, plus Startup at the bottom, so a pop in endElement matches
	/// the push in startElement for the same element.
	/// </summary>
	private ISaxParserStack _xmlStack;
	/// <summary>
	/// A single slot rather than a stack, so a value set by one decoder is overwritten by the next
	/// setCurrentObject call.
	/// </summary>
	private object _currentBuiltObject;
	private ClassStack _typeStack;
	private ObjectStack _objectStack;
	
	/// <summary>
	/// Built lazily on the first getDeserializer call; keys are Class objects and values are codec
	/// instances that every lookup of that class shares.
	/// </summary>
	private java.util.HashMap _class2Decoder;
	private ISoapDeserializable _arrayDeser;
	private ISoapDeserializable _structureDeser;
	
	/// <summary>
	/// Maps an href key to the callbacks waiting for that object; an entry is removed once
	/// putIdObject resolves it.
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(0)]
	public java.util.Map _callbacks;
	
	/// <summary>
	/// Keys always start with '#', because putIdObject adds that prefix before storing.
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(0)]
	public java.util.Map _referencedObjects;
	
	[com.ms.vjsharp.cor.JavaFlags(0)]
	public object extraInfo;
	
	public ParserEngine(Envelope request, InterfaceDescriptor iServiceDescriptor)
	{
		_request = request;
		_descriptor = iServiceDescriptor;
		
	} //ParserEngine
	
	
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
	public virtual void startDocument()
	{
		// Only the three stacks are recreated for a new document; the id tables, callbacks,
		// current object and extra info keep any values set earlier.
		_xmlStack = new ISaxParserStack();
		_typeStack = new ClassStack();
		_objectStack = new ObjectStack();
		
		// Startup stays at the bottom of the parser stack so the outermost element is routed
		// through its startSubElement.
		_xmlStack.push(new Startup(this));
		
	} //startDocument
	
	
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
	public virtual void endDocument()
	{
	} //endDocument
	
	
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
	public virtual void startPrefixMapping(string prefix, string uri)
	{
		// Only the parser on top of the stack is told about prefix mappings.
		_xmlStack.peek().startPrefixMapping(prefix, uri);
		
	} //startPrefixMapping
	
	
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
	public virtual void endPrefixMapping(string prefix)
	{
		_xmlStack.peek().endPrefixMapping(prefix);
		
	} //endPrefixMapping
	
	
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
	public virtual void startElement(string uri, string localName, string qName, ParserAttributes attributes)
	{
		// The top of the stack is the handler of the element that encloses the new one.
		ISaxParser caller = _xmlStack.peek();
		if (caller is ISoapDeserializable)
		{
			ISoapDeserializable coder = (ISoapDeserializable) caller;
			// A codec picks the parser for its child; the child is pushed before its own start
			// call so that nested events reach it.
			ISaxParser deser = coder.startSubElement(uri, localName, attributes, this);
			_xmlStack.push(deser);
			
			// EncoderDecoder instances get the context-aware overload, which has no qName but
			// receives this engine as the context.
			if (deser is com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder)
			{
				coder = (ISoapDeserializable) deser;
				coder.startElement(uri, localName, attributes, this);
			}
			else
			{
				deser.startElement(uri, localName, qName, attributes);
			}
		}
		else
		{
			// A plain parser is pushed a second time so the stack still has one entry per open
			// element; endElement then finds the same parser below and skips endSubElement.
			_xmlStack.push(caller);
			caller.startElement(uri, localName, qName, attributes);
		}
		
	} //startElement
	
	
	/// <summary>
	/// Ends the element on top of the stack: a codec gets the context-aware endElement, any other
	/// parser the plain SAX call; the handler below it, when it is a different codec, is then told
	/// that its child ended so it can take the child's value from the context.
	/// </summary>
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
	public virtual void endElement(string uri, string localName, string qName)
	{
		ISaxParser ended = _xmlStack.pop();
		if (ended is com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder)
			((ISoapDeserializable) ended).endElement(uri, localName, this);
		else
			ended.endElement(uri, localName, qName);
		// Equality with the ended parser means the same plain parser was pushed twice, which must
		// not receive a sub-element end.
		ISaxParser parent = _xmlStack.peek();
		if (parent != ended && parent is ISoapDeserializable)
			((ISoapDeserializable) parent).endSubElement(uri, localName, this);
	} //endElement
	
	
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
	public virtual void characters(char[] ch, int start, int length)
	{
		ISaxParser caller = _xmlStack.peek();
		// Text is passed only to the parser of the innermost open element.
		caller.characters(ch, start, length);
		
	} //characters
	
	
	public virtual string getSchemaLocation()
	{
		return null;
		
	} //getSchemaLocation
	
	
	public virtual bool isNamespaceAware()
	{
		// isNullValue compares attribute URIs and local names, which the parser reports only when
		// it processes namespaces.
		return true;
		
	} //isNamespaceAware
	
	public virtual object getCurrentObject()
	{
		return _currentBuiltObject;
		
	} //getCurrentObject
	
	public virtual void setCurrentObject(object iValue)
	{
		_currentBuiltObject = iValue;
		
	} //setCurrentObject
	
	/// <summary>
	/// Peek or pop on an empty stack reads index -1 and throws IndexOutOfRangeException, so
	/// decoders must pair each push with a pop.
	/// </summary>
	public virtual java.lang.Class peekCurrentClass()
	{
		return _typeStack.peek();
		
	} //peekCurrentClass
	
	public virtual java.lang.Class popCurrentClass()
	{
		return _typeStack.pop();
		
	} //popCurrentClass
	
	public virtual void pushCurrentClass(java.lang.Class iType)
	{
		_typeStack.push(iType);
		
	} //pushCurrentClass
	
	/// <summary>
	/// Holds the partly built array or bean of each open compound element; the same pairing rule as
	/// the class stack applies.
	/// </summary>
	public virtual object peekArrayOrStructureContext()
	{
		return _objectStack.peek();
		
	} //peekArrayOrStructureContext
	
	public virtual object popArrayOrStructureContext()
	{
		return _objectStack.pop();
		
	} //popArrayOrStructureContext
	
	public virtual void pushArrayOrStructureContext(object iArrayOrBeanContext)
	{
		_objectStack.push(iArrayOrBeanContext);
		
	} //pushArrayOrStructureContext
	
	public virtual ISoapDeserializable getDeserializer(java.lang.Class iClass)
	{
		if (_class2Decoder == null)
		{
			_class2Decoder = new java.util.HashMap();
			
			// Each primitive type and its wrapper class map to the same codec, so an int parameter
			// and an Integer parameter decode alike.
			_class2Decoder.put(java.lang.Byte.TYPE, com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.ByteCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.lang.Byte)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.ByteCoDec);
			
			_class2Decoder.put(java.lang.Boolean.TYPE, com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.BooleanCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.lang.Boolean)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.BooleanCoDec);
			
			_class2Decoder.put(java.lang.Short.TYPE, com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.ShortCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.lang.Short)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.ShortCoDec);
			
			_class2Decoder.put(java.lang.Integer.TYPE, com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.IntegerCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.lang.Integer)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.IntegerCoDec);
			
			_class2Decoder.put(java.lang.Long.TYPE, com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.LongCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.lang.Long)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.LongCoDec);
			
			_class2Decoder.put(java.lang.Float.TYPE, com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.FloatCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.lang.Float)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.FloatCoDec);
			
			_class2Decoder.put(java.lang.Double.TYPE, com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.DoubleCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.lang.Double)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.DoubleCoDec);
			
			_class2Decoder.put(java.lang.Class.FromType(typeof(string)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.StringCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(sbyte[])), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.ByteArrayCoDec);
			_class2Decoder.put(java.lang.Class.FromType(typeof(java.util.GregorianCalendar)), com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder.CalendarCoDec);
			
			try
			{
				// The class is loaded by name so a missing legacy Replica type only skips this
				// entry instead of stopping the table build.
				_class2Decoder.put(java.lang.Class.forName("com.quavanex.pprgenericws.pprreplica.Replica"), new com.quavanex.catjwsinfra.transport.soap.literal.ReplicaEncoderDecoder());
			}
			catch (java.lang.ClassNotFoundException)
			{
				if (_trace.isActivated())
				{
					_trace.println("com.quavanex.pprgenericws.pprreplica.Replica is deprecated");
				}
			}
			
			_class2Decoder.put(java.lang.Class.FromType(typeof(com.quavanex.catjsystem.catjsyreplica.Replica)), new com.quavanex.catjwsinfra.transport.soap.literal.Replica2EncoderDecoder());
			
			// If not standard classes, we create one decoder for arrays and bean
			_arrayDeser = new com.quavanex.catjwsinfra.transport.soap.literal.ArrayEncoderDecoder();
			// The array and structure codecs are single instances that every class without a table
			// entry shares.
			_structureDeser = new com.quavanex.catjwsinfra.transport.soap.literal.StructureEncoderDecoder();
		}
		
		ISoapDeserializable foundDeser = (ISoapDeserializable) _class2Decoder.get(iClass);
		if (foundDeser == null)
		{
			// Lookup order: an exact class match in the table first, then any array type goes to
			// the array codec, and everything else goes to the structure codec; for example, int[]
			// has no entry and so gets the array codec, while a bean class gets the structure
			// codec.
			if (iClass.isArray())
			{
				foundDeser = _arrayDeser;
			}
			else
			{
				foundDeser = _structureDeser;
			}
		}
		
		return foundDeser;
		
	} //getDeserializer
	
	public virtual InterfaceDescriptor getServiceDescriptor()
	{
		return _descriptor;
		
	} //getServiceDescriptor
	
	public virtual bool isNullValue(ParserAttributes iAttributes)
	{
		// Returns true only for an attribute in the XML Schema instance namespace with local name
		// nil and the exact value "true"; the values "1" and "TRUE" do not match.
		int len = iAttributes.getLength();
		if (len > 0)
		{
			System.String att_uri = "http://www.w3.org/2001/XMLSchema-instance";
			System.String att_local_name = "nil";
			for (int i = 0; i < len; i++)
			{
				if (com.ms.vjsharp.lang.StringImpl.equals(iAttributes.getURI(i), att_uri) && com.ms.vjsharp.lang.StringImpl.equals(iAttributes.getLocalName(i), att_local_name) && com.ms.vjsharp.lang.StringImpl.equals(iAttributes.getValue(i), "true"))
					return true;
			}
		}
		return false;
		
	} //isNullValue
	
	public virtual System.String getHrefAttribute(ParserAttributes iAttributes)
	{
		// Matches on the qualified name, so only an unprefixed href attribute is found; the first
		// match wins, and the result is null when there is none.
		int len = iAttributes.getLength();
		if (len > 0)
		{
			System.String att_name = "href";
			for (int i = 0; i < len; i++)
			{
				if (com.ms.vjsharp.lang.StringImpl.equals(iAttributes.getQName(i), att_name))
					return iAttributes.getValue(i);
			}
		}
		return null;
		
	} //getHrefAttribute
	
	public virtual System.String getIdAttribute(ParserAttributes iAttributes)
	{
		// Same matching rule as getHrefAttribute: the unprefixed qualified name id, first match,
		// or null.
		int len = iAttributes.getLength();
		if (len > 0)
		{
			System.String att_name = "id";
			for (int i = 0; i < len; i++)
			{
				if (com.ms.vjsharp.lang.StringImpl.equals(iAttributes.getQName(i), att_name))
					return iAttributes.getValue(i);
			}
		}
		return null;
		
	} //getIdAttribute
	
	/// <summary>
	/// The id is used as given as the key, so it must be the href form (for example "#a") to meet
	/// the key that putIdObject builds; several callbacks can wait on the same key.
	/// </summary>
	public virtual void setResolveCallback(System.String id, ISoapResolveCallback cbk)
	{
		if (_callbacks == null)
		{
			_callbacks = new java.util.HashMap();
		}
		// This does not look at _referencedObjects, so a callback registered after the object has
		// been stored is not fired here.
		java.util.List cbks = (java.util.List) _callbacks.get(id);
		if (cbks == null)
		{
			cbks = new java.util.ArrayList();
			_callbacks.put(id, cbks);
		}
		cbks.add(cbk);
		
	} //setResolveCallback
	
	public virtual object getIdObject(System.String id)
	{
		if (_referencedObjects == null)
		{
			return null;
		}
		// No prefix is added on lookup, so callers pass the href form, for example "#a".
		return _referencedObjects.get(id);
		
	} //getIdObject
	
	public virtual void putIdObject(System.String id, object @object)
	{
		if (_referencedObjects == null)
		{
			_referencedObjects = new java.util.HashMap();
		}
		// Worked example: id "a" is stored under "#a", which matches an href value of "#a".
		System.String key = new java.lang.StringBuffer().append("#").append(id).ToString();
		_referencedObjects.put(key, @object);
		if (_callbacks == null)
		{
			return ;
		}
		// Each callback waiting on the key gets the object, and the list is then removed so that a
		// callback fires at most once.
		java.util.List cbks = (java.util.List) _callbacks.get(key);
		if (cbks != null)
		{
			java.util.Iterator i = cbks.iterator();
			for (; i.hasNext(); )
			{
				ISoapResolveCallback cbk = (ISoapResolveCallback) i.next();
				cbk.resolve(@object);
			}
			_callbacks.remove(key);
		}
		
	} //putIdObject
	
	public virtual object getDecodingExtraInfo()
	{
		// An opaque value that this engine only stores; decoders set and read it through the
		// context.
		return extraInfo;
		
	} //getDecodingExtraInfo
	
	public virtual void setDecodingExtraInfo(object info)
	{
		extraInfo = info;
		
	} //setDecodingExtraInfo
	
	/// <summary>
	/// MemberwiseClone
	/// ToString
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(4227077)]
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
	public virtual object MemberwiseClone()
	{
		com.ms.vjsharp.lang.ObjectImpl.clone(this);
		return base.MemberwiseClone();
	} //MemberwiseClone
	
	[com.ms.vjsharp.cor.JavaFlags(4227073)]
	public override System.String ToString()
	{
		return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
	} //ToString
	
	/// <summary>
	/// ISaxParserStack
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(42)]
	private class ISaxParserStack
	{
		/// <summary>
		/// _cursor is the index of the top element, and -1 means empty.
		/// </summary>
		private com.quavanex.catjsystem.catjsyxmlparser.ISaxParser[] _elts;
		private int _cursor;
		
		public virtual ISaxParser peek()
		{
			return _elts[_cursor];
		}
		
		public virtual ISaxParser pop()
		{
			ISaxParser result = _elts[_cursor];
			// The popped slot is cleared so that the array no longer holds the parser.
			_elts[_cursor--] = null;
			return result;
		}
		
		public virtual void push(ISaxParser o)
		{
			// When the array is full, capacity grows by 16: with 16 slots and _cursor at 15, a
			// push makes 32 slots, copies the first 16, and stores the new entry at index 16.
			if (_cursor >= _elts.Length - 1)
			{
				System.Object[] oldelts = _elts;
				int newCapacity = oldelts.Length + 16;
				// Guards against int overflow of the grown size.
				if (newCapacity < 0)
					throw new java.lang.NegativeArraySizeException();
				_elts = new com.quavanex.catjsystem.catjsyxmlparser.ISaxParser[newCapacity];
				java.lang.System.arraycopy(oldelts, 0, _elts, 0, oldelts.Length);
			}
			_elts[++_cursor] = o;
		}
		
		[com.ms.vjsharp.cor.JavaFlags(2)]
		public ISaxParserStack()
		{
			_cursor =  - 1;
			_elts =  new ISaxParser[16];
			
		} //ctor
		
		/// <summary>
		/// MemberwiseClone
		/// ToString
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		} //MemberwiseClone
		
		[com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		} //ToString
		
	} //ISaxParserStack
	
	/// <summary>
	/// ClassStack
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(42)]
	private class ClassStack
	{
		/// <summary>
		/// Same layout as ISaxParserStack: top at _cursor, -1 means empty, and the array grows by
		/// 16 when full.
		/// </summary>
		private java.lang.Class[] _elts;
		private int _cursor;
		
		public virtual java.lang.Class peek()
		{
			return _elts[_cursor];
		}
		
		public virtual java.lang.Class pop()
		{
			java.lang.Class result = _elts[_cursor];
			_elts[_cursor--] = null;
			return result;
		}
		
		public virtual void push(java.lang.Class o)
		{
			if (_cursor >= _elts.Length - 1)
			{
				System.Object[] oldelts = _elts;
				int newCapacity = oldelts.Length + 16;
				if (newCapacity < 0)
					throw new java.lang.NegativeArraySizeException();
				_elts = new java.lang.Class[newCapacity];
				java.lang.System.arraycopy(oldelts, 0, _elts, 0, oldelts.Length);
			}
			_elts[++_cursor] = o;
		}
		
		[com.ms.vjsharp.cor.JavaFlags(2)]
		public ClassStack()
		{
			_cursor =  - 1;
			_elts =  new java.lang.Class[16];
			
		} //ctor
		
		/// <summary>
		/// MemberwiseClone
		/// ToString
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		} //MemberwiseClone
		
		[com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		} //ToString
		
	} //ClassStack
	
	/// <summary>
	/// ObjectStack
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(42)]
	private class ObjectStack
	{
		/// <summary>
		/// Same layout and growth rule as the other two stacks, holding any object.
		/// </summary>
		private object[] _elts;
		private int _cursor;
		
		public virtual object peek()
		{
			return _elts[_cursor];
		}
		
		public virtual object pop()
		{
			object result = _elts[_cursor];
			_elts[_cursor--] = null;
			return result;
		}
		
		public virtual void push(object o)
		{
			if (_cursor >= _elts.Length - 1)
			{
				System.Object[] oldelts = _elts;
				int newCapacity = oldelts.Length + 16;
				if (newCapacity < 0)
					throw new java.lang.NegativeArraySizeException();
				_elts = new object[newCapacity];
				java.lang.System.arraycopy(oldelts, 0, _elts, 0, oldelts.Length);
			}
			_elts[++_cursor] = o;
		}
		
		[com.ms.vjsharp.cor.JavaFlags(2)]
		public ObjectStack()
		{
			_cursor =  - 1;
			_elts =  new object[16];
			
		} //ctor
		
		/// <summary>
		/// MemberwiseClone
		/// ToString
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		} //MemberwiseClone
		
		[com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		} //ToString
		
	} //ObjectStack
	
	/// <summary>
	/// Startup
	/// </summary>
	[com.ms.vjsharp.cor.InnerAttribute()]
	[com.ms.vjsharp.cor.JavaFlags(34)]
	private class Startup:com.quavanex.catjwsinfra.transport.soap.literal.EncoderDecoder
	{
		/// <summary>
		/// The engine that created this Startup; it gives access to the request for the envelope
		/// decoder.
		/// </summary>
		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		[com.ms.vjsharp.cor.JavaFlags(32770)]
		private ParserEngine _enclosing;
		
		
		/// <summary>
		/// Startup sits below the outermost element and is never popped, so its element and child
		/// callbacks have nothing to do.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
		public override void endElement(System.String uri, System.String localName, IDecodingContext context)
		{
			
		} //endElement
		
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
		public override void endElement(System.String uri, System.String localName, System.String qName)
		{
			
		} //endElement
		
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
		public override void startElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
		{
		} //startElement
		
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
		public override void startElement(System.String uri, System.String localName, System.String qName, ParserAttributes attributes)
		{
			
		} //startElement
		
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
		public override void endSubElement(System.String uri, System.String localName, IDecodingContext context)
		{
			
		} //endSubElement
		
		
		/// <summary>
		/// Returned whatever the element's name, so the envelope decoder gets the outermost element
		/// of the document.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
		public override ISaxParser startSubElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
		{
			// On est au top niveau
			return new com.quavanex.catjwsinfra.transport.soap.literal.EnvelopeEncoderDecoder(_enclosing._request);
		} //startSubElement
		
		/// <summary>
		/// ctor
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(2)]
		public Startup(ParserEngine b)
		{
			_enclosing = b;
			if (b == null)
				com.ms.vjsharp.lang.ObjectImpl.getClass(b);
			
		} //ctor
		
	} //Startup
	
} //ParserEngine
} //namespace com.quavanex.catjwsinfra.transport.soap
