using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.pprgenericws.pprreplica
{

	using Streamable				= com.quavanex.catjsystem.binarystream.Streamable;
	using DuplicateNameException			= com.quavanex.pprgenericws.pprreplica.exceptions.DuplicateNameException;
	using ArgumentNullException			= com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException;
	using System.Runtime.CompilerServices;

	
	[JavaInterfaces("2;com/quavanex/catjsystem/binarystream/Streamable;com/quavanex/pprgenericws/pprreplica/IReplicaListener;")]
	public partial class AttributeDefList : Streamable, IReplicaListener
	{
	    /// <summary>
	    /// Ordered attribute definitions. Every change must update both this and _itemnames so they
	    /// hold the same attributes.
	    /// </summary>
	    private 	java.util.Vector          _items;
		/// <summary>
		/// Maps each attribute name to its AttributeDef for lookup by name. It is not streamed;
		/// readObject rebuilds it from _items.
		/// </summary>
		private 	java.util.Hashtable       _itemnames;
		/// <summary>
		/// The class that owns this list. It is set on every added attribute and is the source of
		/// the insert and remove events.
		/// </summary>
		private		ClassDef				_class;
		

		
		/// <summary>
		/// Construct the list.
		/// </summary>
		public AttributeDefList() 
		{
			
			_items = new java.util.Vector();
			_itemnames = new java.util.Hashtable();
		}
		
		/// <summary>
		/// Constructor from sub classes.
		/// </summary>
		/// <param name="cls">
		///Parent class.
		///</param>
		[JavaFlags(4)]		public AttributeDefList(ClassDef cls) 
		{
			
			_items = new java.util.Vector();
			_itemnames = new java.util.Hashtable();
			// The owning class is the source used in notifyEvent, so subclass lists must be built
			// with this constructor for events to name a class.
			_class=cls;
		}
		
		
		
		/// <summary>
		/// Gets the attribute for a attributeName.
		/// </summary>
		/// <param name="attributeName">
		/// name of the attribute.</param>
		public virtual AttributeDef getItem(string attributeName) 
		{
			// Returns null when the name is not defined.
			return (AttributeDef) this._itemnames.@get(attributeName);
		}

		/// <summary>
		/// Gets the attribute at a position.
		/// </summary>
		public virtual AttributeDef getItem(int index) 
		{
			return (AttributeDef) this._items.elementAt(index);
		}
		
		
		/// <summary>
		/// Adds an attribute.
		/// </summary>
		/// <param name="attribute">
		/// the attribute to add.</param>
		public virtual void  @add(AttributeDef attribute) 
		{
			// A null attribute is rejected before either collection changes, so a failed add
			// leaves the list unchanged.
			if (attribute == null)
				throw new ArgumentNullException();

			string attributeName = attribute.getAttributeName();
			// Names are unique within a list, including names inherited from a super class. A
			// repeat throws and nothing is added.
			if (this.includes(attributeName))
				throw new DuplicateNameException(attributeName + " already defined");
			
			// The new attribute goes at the end, so the event index below is size()-1. With three
			// attributes already present, the new one is at index 3.
			this._items.addElement(attribute);
			this._itemnames.put(attributeName, attribute);
			// The attribute is tied to this list's class, not to the class it may have come from.
			attribute.setClassDef(this._class);

			//Notify event
			ReplicaMessageDispatcher.notifyEvent( _class, 1 , this._items.size() - 1 );			
		}
		
		
		/// <summary>
		/// Tests if attribute is defined.
		/// </summary>
		/// <param name="attributeName">
		/// the attribute</param>
		public virtual bool includes(string attributeName) 
		{
			// Tests the name map only, so it covers both own and inherited attributes.
			return _itemnames.containsKey(attributeName);
		}
		
		
		/// <summary>
		/// Gets the index of the attribute.
		/// </summary>
		/// <param name="attribute">
		/// the attribute to find.</param>
		public virtual int indexOf(AttributeDef attribute) 
		{
			// Finds the attribute by identity or equals in list order. Returns -1 when it is
			// absent.
			return _items.indexOf(attribute, 0);
		}
		
		
		/// <summary>
		/// Gets the index of the attribute.
		/// </summary>
		/// <param name="attributeName">
		/// the attribute to find.</param>
		public virtual int indexOf(string attributeName) 
		{
			// The map lookup avoids a list scan for unknown names, which give -1 at once.
			AttributeDef att = (AttributeDef) this._itemnames.@get(attributeName);
			if (att != null )
				return this._items.indexOf(att, 0);
			
			return -1;
		}
		
		
		/// <summary>
		/// Removes an attribute by its AttributeDef
		/// </summary>
		/// <param name="attDef">
		/// the attribute.</param>
		public virtual void  @remove(AttributeDef attDef) 
		{
			// Removing an attribute that is not in the list does nothing and fires no event.
			int i=indexOf(attDef);
			if (i != -1)
				@remove(i);
		}
		
		
		/// <summary>
		/// Removes an attribute by its name.
		/// </summary>
		/// <param name="attName">
		/// the attribute.</param>
		public virtual void  @remove(string attName) 
		{
			// An unknown name does nothing and fires no event.
			int i=indexOf(attName);
			if (i != -1)
				@remove(i);
		}
		
		
		/// <summary>
		/// Removes an attribute by its index.
		/// </summary>
		/// <param name="index">
		/// the attribute.</param>
		public virtual void  @remove(int index) 
		{
			// An index out of range is ignored without an exception or an event.
			if (index < 0 || index >= this._items.size()) 
				return ;
		
			
			// The name is read before the element is removed so that the map entry can be removed
			// as well.
			string name = ((AttributeDef) this._items.elementAt(index)).getAttributeName();
			
			this._itemnames.@remove(name);
			// Later attributes shift down by one. Listeners get the old index and must remove at
			// that same index.
			this._items.removeElementAt(index);

			//Notify event
			ReplicaMessageDispatcher.notifyEvent( _class, 2, index );
		}
		
		
		/// <summary>
		/// Gets the number if attributes.
		/// </summary>
		public virtual int getCount()
		{ 
			return this._items.size();
		}


		
		/// <summary>
		/// Gets the parent class.
		/// </summary>
		[JavaFlags(4)]		public virtual ClassDef getClassDef()
		{ 
			return this._class;
		}
		

		[JavaThrownExceptions("1;java/io/IOException;")]		public virtual void  writeObject(com.quavanex.catjsystem.binarystream.ObjectOutputStream stream) 
		{
			// Only the class and the ordered list are written. The order here must match
			// readObject.
			stream.writeObject(this._class);
			stream.writeObject(this._items);
		}
		
		
		[JavaThrownExceptions("1;java/io/IOException;")]		public virtual void  readObject(com.quavanex.catjsystem.binarystream.ObjectInputStream stream) 
		{
			// Reads in the same order as writeObject: class first, then the list.
			_class = (ClassDef) stream.readObject();
			_items = (java.util.Vector) stream.readObject();
			
			// Rebuilds the name map, which is not streamed. If two elements share a name, the
			// later one wins in the map.
			for (int i = 0; i < this._items.size(); i++) 
			{
				AttributeDef att = (AttributeDef) this._items.elementAt(i);
				string name = att.getAttributeName();
				this._itemnames.put(name, att);
			}
		}
		
		
		/// <summary>
		/// Adds the super class attributes.
		/// </summary>
		/// <param name="superClass">
		/// the super class.</param>
		[JavaFlags(4)]		public virtual void  addSuperClassAttributes(ClassDef superClass) 
		{
			// Inherited attributes are copied into this list so that lookups by name and index see
			// them without walking up to the parent.
			AttributeDefList attrList = superClass.getAttributes();

			for (int i = 0; i < attrList.getCount(); i++) 
			{
				AttributeDef att = attrList.getItem(i);
				string name = att.getAttributeName();
				// A name already present in this list is kept, and the inherited one is skipped.
				if (this._itemnames.@get(name) != null) 
				{
					continue;
				}
				// Each inherited attribute goes at the index it has in the super class, so
				// inherited attributes come before the ones already in this list. No add event is
				// fired for these inserts.
				this._items.insertElementAt(att, i);
				this._itemnames.put(name, att);
			}

			//Register fo listen events on super class
			ReplicaMessageDispatcher.addListener( this, superClass );
		}
		
		/// <summary>
		/// Handle what, event on source class, see <see cref="IReplicaListener.fireEvent"/> javadoc and recieved parameter. Overrides <see cref="IReplicaListener.fireEvent"/>.
		/// </summary>
		public virtual void fireEvent(object source, int what, int index)
		{
			// The source must be a ClassDef. Any other object throws a cast exception.
			ClassDef src = (ClassDef) source;

			AttributeDefList ll			= src.getAttributes();
			// Code 1 means an insert, matching the code sent by add. The attribute is read from
			// the source list at the index given in the event.
			if( what == 1 )
			{
				AttributeDef att = ll.getItem(index);
				string name = att.getAttributeName();
				// An inherited name that clashes with one already here throws, and this list is
				// left unchanged.
				if (_itemnames.@get(name) != null)
				{	throw new DuplicateNameException("AttributeDef name " + name + "redefinition" );}
				// Inserts at the same index as in the super class, which keeps inherited positions
				// aligned with the parent.
				_items.insertElementAt( att, index );
				_itemnames.put(name, att);

				
				//Notify event
				ReplicaMessageDispatcher.notifyEvent( _class, 1 , index );
				
				//Notify event
				ReplicaMessageDispatcher.notifyEvent( this, 1 , index );
			}
			else if( what == 2 )
			{
				// Removes at the index given by the super class. This relies on inherited
				// attributes sitting at the same indexes here.
				AttributeDef att	= (AttributeDef) _items.elementAt( index );
				string	name		= att.getAttributeName();
				_items.removeElementAt( index );
				_itemnames.remove(name);

				//Notify event
				ReplicaMessageDispatcher.notifyEvent( _class, 2, index );

				//Notify event
				ReplicaMessageDispatcher.notifyEvent( this, 2, index );
			}

			
		}
		
		
		
		/// <summary>
		/// Test whether given object is the same.
		/// </summary>
		/// <param name="obj">
		/// the tested object.</param>
		public virtual bool isEqual(object obj) 
		{
			
			// The same instance is always equal.
			if (obj == this) 
				return true;
			
			if ((obj == null) || (! (obj is AttributeDefList))) 
				return false;
			
			
			AttributeDefList list = (AttributeDefList) obj;
			// Lists of different lengths are never equal.
			if (_items.size() != list._items.size()) 
				return false;
			
			
			// The comparison follows order: the same attributes in a different order are not
			// equal.
			for (int i = 0; i < _items.size(); i++) 
			{
				AttributeDef mine = (AttributeDef) _items.elementAt(i);
				if (!mine.isEqual(list._items.elementAt(i))) 
					return false;
			}
			
			
			return true;
		}
	}
}
