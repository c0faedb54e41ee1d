/*
 * Wraps a replica Instance so that values going in and out stay in wrapper form. Reads turn
 * Instance results into IPDInstance objects tied to the same IPDReplica, and writes and
 * comparisons unwrap them first. Plain attribute access goes to the inner instance. The ID, the
 * name and name-based lookups are answered by the owning replica, which receives this wrapper.
 */
using System;
using AttributeDef = com.quavanex.catjsystem.catjsyreplica.AttributeDef;
using ClassDef = com.quavanex.catjsystem.catjsyreplica.ClassDef;
using Instance = com.quavanex.catjsystem.catjsyreplica.Instance;
using ObjectInputStream = com.quavanex.catjsystem.binarystream.ObjectInputStream;
using ObjectOutputStream = com.quavanex.catjsystem.binarystream.ObjectOutputStream;
namespace com.quavanex.selveto.pprwebbrowser.ipd
{
	
	public class IPDInstance
	{
		/// <summary>
		/// The wrapped instance that holds the attribute values this wrapper reads and writes.
		/// </summary>
		private Instance _instance;
		/// <summary>
		/// Owning replica, passed on to every wrapper built by wrapIfInstance and asked for the ID
		/// and name.
		/// </summary>
		private IPDReplica _ipdReplica;
		[com.ms.vjsharp.cor.JavaFlags(4)]
		public IPDInstance(IPDReplica iIPDReplica, Instance iRefInstance)
		{
			this._ipdReplica = iIPDReplica;
			this._instance = iRefInstance;
		}
		public virtual ClassDef getClassDef()
		{
			return this._instance.getClassDef();
		}
		public virtual void  clearValue(int iIndex)
		{
			this._instance.clearValue(iIndex);
		}
		public virtual void  clearValue(AttributeDef iAttributeDef)
		{
			this._instance.clearValue(iAttributeDef);
		}
		/// <summary>
		/// Instance values come back wrapped; other values, such as strings, are returned as they
		/// are.
		/// </summary>
		public virtual System.Object getValue(int iIndex)
		{
			return this.wrapIfInstance(this._instance.getValue(iIndex));
		}
		public virtual System.Object getValue(AttributeDef iAttributeDef)
		{
			return this.wrapIfInstance(this._instance.getValue(iAttributeDef));
		}
		public virtual bool isDefined(int iIndex)
		{
			return this._instance.isDefined(iIndex);
		}
		public virtual bool isDefined(AttributeDef iAttributeDef)
		{
			return this._instance.isDefined(iAttributeDef);
		}
		public virtual bool isCleared(int iIndex)
		{
			return this._instance.isCleared(iIndex);
		}
		public virtual bool isCleared(AttributeDef iAttributeDef)
		{
			return this._instance.isCleared(iAttributeDef);
		}
		public virtual void  setValue(int iIndex, System.Object iValue)
		{
			// Unlike the definition-based overload below, a null value is handed to the inner
			// instance as is rather than clearing the attribute.
			this._instance.setValue(iIndex, this.unwrapIfIPDInstance(iValue));
		}
		public virtual void  setValue(AttributeDef iAttributeDef, System.Object iValue)
		{
			// A null value clears the attribute instead of being stored.
			if (iValue == null)
				this._instance.clearValue(iAttributeDef);
			else
				this._instance.setValue(iAttributeDef, this.unwrapIfIPDInstance(iValue));
		}
		public virtual Instance[] getRelatedInstances()
		{
			return this._instance.getRelatedInstances();
		}
		public virtual void  writeObject(ObjectOutputStream oStream)
		{
			this._instance.writeObject(oStream);
		}
		public virtual void  readObject(ObjectInputStream iStream)
		{
			this._instance.readObject(iStream);
		}
		public  override System.String ToString()
		{
			return this._instance.ToString();
		}
		/// <summary>
		/// Unwrapping lets a wrapper be compared against another wrapper's inner Instance.
		/// </summary>
		public virtual bool isEqual(System.Object anotherObject)
		{
			return this._instance.isEqual(this.unwrapIfIPDInstance(anotherObject));
		}
		public virtual IPDReplica getIPDReplica()
		{
			return this._ipdReplica;
		}
		/// <summary>
		/// An array of wrappers is copied element by element into a new Instance array of the same
		/// length; any other object, null included, passes through.
		/// </summary>
		private System.Object unwrapIfIPDInstance(System.Object iObject)
		{
			if (iObject is IPDInstance)
			{
				return ((IPDInstance) iObject)._instance;
			}
			else if (iObject is IPDInstance[])
			{
				IPDInstance[] ipdInstances = (IPDInstance[]) iObject;
				Instance[] instances = new Instance[ipdInstances.Length];
				for (int i = 0; i < ipdInstances.Length; i++)
					instances[i] = ipdInstances[i]._instance;
				return instances;
			}
			else
			{
				return iObject;
			}
		}
		/// <summary>
		/// Every call builds fresh wrappers, so two reads of the same attribute give distinct
		/// objects; compare them with isEqual, not by reference.
		/// </summary>
		private System.Object wrapIfInstance(System.Object iObject)
		{
			if (iObject is Instance)
			{
				return new IPDInstance(this._ipdReplica, (Instance) iObject);
			}
			else if (iObject is Instance[])
			{
				Instance[] instances = (Instance[]) iObject;
				IPDInstance[] ipdInstances = new IPDInstance[instances.Length];
				for (int i = 0; i < instances.Length; i++)
					ipdInstances[i] = new IPDInstance(this._ipdReplica, instances[i]);
				return ipdInstances;
			}
			else
			{
				return iObject;
			}
		}
		public virtual System.String getID()
		{
			return this._ipdReplica.getID(this);
		}
		
		/// <summary>
		/// Reads the attribute "name" through the replica and casts it to string.
		/// </summary>
		public virtual System.String getName()
		{
			return ((System.String) this._ipdReplica.getValue(this, "name"));
		}
		
		public virtual System.Object getValue(System.String iAttributeName)
		{
			return this._ipdReplica.getValue(this, iAttributeName);
		}
	} //end of class
} //end of namespace
