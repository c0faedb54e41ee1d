/*
 * Binds one class definition to the instances created for it and writes them out as XML or to a
 * binary stream. ModelSet.add sets the replica and then calls verify, which locks the class
 * definition, resolves its superclass through the replica's models, inherits that superclass's
 * attributes and installs a fresh instance set. Because verify and marshall both read the replica,
 * setReplica has to come first. After a binary load, addBehavior restores the listeners that
 * readObject does not rebuild.
 */
using System;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.pprgenericws.pprreplica.exceptions;
using com.quavanex.catjsystem.catjsyxmlparser;
using java.io;
namespace com.quavanex.pprgenericws.pprreplica
{
/// 
/// <summary><para>
/// This class basically handles a set of <see cref="Instance"/>s and their
/// immuable associated <see cref="ClassDef"/>
/// </para>
/// </summary>
/// <seealso cref="ClassDef"/>
	/// <seealso cref="Instance"/>
	public class Model : com.quavanex.catjsystem.binarystream.Streamable
	{
public Model()
		{
		}

/// 
/// <summary><para>
/// Model constructor comment.
/// </para>
/// </summary>
/// <param name="classDef">ClassDef</param>
public Model(ClassDef classDef)
		{
			// Only the definition is stored here; the instance set and replica are assigned later
			// by verify and setReplica, or by readObject.
			this._classDef = classDef;
		}

/// 
/// <summary><para>
/// Returns the m_classDef.
/// </para>
/// </summary>
/// <returns>ClassDef</returns>
public virtual ClassDef getClassDef()
		{
			return _classDef;
		}

/// 
/// <summary><para>
/// Returns the m_instances.
/// </para>
/// </summary>
/// <returns>InstanceSet</returns>
public virtual InstanceSet getInstances()
		{
			return _instanceSet;
		}

public virtual Instance createInstance()
		{
			// Each new instance is appended to the current instance set, so marshall, ToString and
			// isEqual see instances in creation order.
			Instance llInstance = new Instance();
			_instanceSet.add(llInstance);
			return llInstance;
		}

public virtual Instance createInstance(bool bFromParser)
		{
			// Same as the parameterless overload, except that the flag is handed to the Instance
			// constructor.
			Instance llInstance = new Instance(bFromParser);
			_instanceSet.add(llInstance);
			return llInstance;
		}

/// 
/// <summary><para>
/// This method marshalls Model as XML.
/// </para>
/// </summary>
/// <seealso cref="Instance"/>
/// <seealso cref="InstanceSet"/>
/// <seealso cref="Replica"/>
/// <param name="iWriter">Writer</param>
	/// <exception cref="java.io.IOException"></exception>
public virtual void marshall(Writer iWriter)
		{
			// The element name is encoded once and reused for every instance. For a class named X
			// with three instances, three sibling X elements are written, with no wrapper around
			// them.
			String lName = Util.encodeName(_classDef.getClassName());
			for (int i = 0; i < _instanceSet.getCount(); i ++)
			{
				Instance llInstance = _instanceSet.getItem(i);
				marshall(iWriter, lName, llInstance);
			}
		}

/// 
/// <summary><para>
/// This method marshalls Instance as XML. 
/// </para>
/// </summary>
/// <seealso cref="Instance"/>
	/// <exception cref="java.io.IOException"></exception>
public virtual void marshall(Writer iWriter, String clsName, Instance ins)
		{
			iWriter.write("<" + clsName);
			// A reference id exists only for instances that a shared relationship points to.
			// Replica.marshall builds that lookup before writing and clears it afterwards, so at
			// other times no id attribute is written.
			String refId = _replica.getReferenceID(ins);
			if (refId != null)
			{
				iWriter.write(" id=\"");
				iWriter.write(refId);
				iWriter.write('"');
			}
			// The ID is either a string, written through Util.encodeAttributeValue, or it is cast
			// to a byte array and written as quoted base64.
			Object iid = ins.getID();
			if (iid != null)
				if (iid is String)
				{
					iWriter.write(" idString=");
					iWriter.write(Util.encodeAttributeValue(((String)iid)));
				}
				else
				{
					iWriter.write(" idBinary=\"");
					iWriter.write(Util.base64((sbyte[]) iid));
					iWriter.write('"');
				}
			// A state of 0 is left out, so a missing state attribute stands for 0.
			sbyte state = ins.getState();
			if (state != 0)
				iWriter.write(" state=\"" + state + '"');
			iWriter.write('>');
			ins.marshall(iWriter, _replica);
			iWriter.write("</" + clsName + '>');
		}

public virtual void setReplica(Replica replica)
		{
			_replica = replica;
		}

public virtual Replica getReplica()
		{
			return _replica;
		}

/// 
/// <summary><para>
/// 
/// </para>
/// </summary>
/// <param name="stream">ObjectOutputStream</param>
	/// <exception cref="java.io.IOException"></exception>
public virtual void writeObject(com.quavanex.catjsystem.binarystream.ObjectOutputStream stream)
		{
			// The three fields are written in a fixed order, and readObject reads them back in
			// that same order. Changing one method without the other breaks binary round trips.
			stream.writeObject(_classDef);
			stream.writeObject(_instanceSet);
			stream.writeObject(_replica);
		}

/// 
/// <summary><para>
/// 
/// </para>
/// </summary>
/// <param name="stream">ObjectInputStream</param>
	/// <exception cref="java.io.IOException"></exception>
public virtual void readObject(com.quavanex.catjsystem.binarystream.ObjectInputStream stream)
		{
			_classDef = (ClassDef) stream.readObject();
			_instanceSet = (InstanceSet) stream.readObject();
			_replica = (Replica) stream.readObject();
		}

/// 
/// <summary><para>
/// This method verifies the consistency of this <see cref="ClassDef"/>
/// instance.
/// </para>
/// </summary>
	/// <exception cref="com.quavanex.pprgenericws.pprreplica.exceptions.ClassDefException"></exception>
public virtual void verify()
		{
			// The lock happens before any check, so the class definition stays locked even when a
			// check below throws.
			_classDef.@lock();
			// The checks run only for subclasses. Looking up this model's own name must return
			// this very object; otherwise another model with the same name was registered first.
			if (_classDef.getSuperName() != null)
			{
				String lClassName = _classDef.getClassName();
				if (_replica.getModels().getItem(lClassName) != this)
					throw new ClassDefException(
						"duplicate ClassDef name " + lClassName);
				// The superclass model must already be in the replica's set, so a superclass has
				// to be added before its subclasses.
				String superName = _classDef.getSuperName();
				Model cls = _replica.getModels().getItem(superName);
				if (cls == null)
					throw new ClassDefException(
						"no ClassDef already defined for " + superName);
				ClassDef llSuperClass = cls.getClassDef();
				if (llSuperClass == null)
					throw new ClassDefException(
						"superClass undefined for ClassDef " + lClassName);
				if (llSuperClass == _classDef)
					throw new ClassDefException(
						"ClassDef cannot be extension of itself " + lClassName);
				_classDef.getAttributes().addSuperClassAttributes(llSuperClass);
			}

			// Any earlier instances are dropped, because verify always ends with an empty instance
			// set bound to this model.
			_instanceSet = new InstanceSet(this);
		}

public virtual void addListeners()
		{
			ReplicaMessageDispatcher.addListener(_instanceSet, _classDef.getAttributes());
		}

public virtual void removeListeners()
		{
			// This uses the same pair as addListeners, so it undoes that registration.
			ReplicaMessageDispatcher.removeListener(_instanceSet, _classDef.getAttributes());
		}

/// <summary>
/// This is used after a binary load. In addition to the instance-set listener, it links this
/// attribute list to the superclass definition.
/// </summary>
public virtual void addBehavior()
		{
			addListeners();
			String lName = _classDef.getSuperName();
			if (lName != null)
			{
				ClassDef llSuperClass = _replica.getModels().getItem(lName).getClassDef();
				ReplicaMessageDispatcher.addListener(_classDef.getAttributes(), llSuperClass);
			}
		}

public override String ToString()
		{
			java.lang.StringBuffer lsb = new java.lang.StringBuffer();
			lsb.append("Model ClassDef=[");
			lsb.append(_classDef);
			lsb.append("] Instances=(");
			for (int i = 0; i < _instanceSet.getCount(); i++)
			{
				if (i != 0)
					lsb.append(", ");
				lsb.append(_instanceSet.getItem(i));
			}
			lsb.append(')');
			return lsb.ToString();
		}

/// <summary>
/// Class definitions and instance sets are compared with their own isEqual; the replica is not
/// compared.
/// </summary>
public virtual bool isEqual(Object obj)
		{
			if (obj == this)
				return true;

			if (obj == null || !(obj is Model)) return false;

			Model mobj = (Model) obj;
			//Classdef
			if (!_classDef.isEqual(mobj._classDef))
					return false;

			//Instances
			return _instanceSet.isEqual(mobj._instanceSet);
		}

private ClassDef _classDef;
private InstanceSet _instanceSet;
private Replica _replica;
	}
}
