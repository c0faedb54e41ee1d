using System;
using java.io;
using java.util;
using com.quavanex.pprgenericws.pprreplica.exceptions;
using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem.binarystream;
namespace com.quavanex.pprgenericws.pprreplica
{
/// 
/// <summary><para>
/// This class is a set of <see cref="Model"/>.
/// </para>
/// </summary>
/// <seealso cref="Model"/>
	public class ModelSet : com.quavanex.catjsystem.binarystream.Streamable
	{
	/// <summary>
	/// Monitor shared by all sets, created once in the static constructor.
	/// </summary>
	private static com.quavanex.catjsystem.catjsymonitor.CATIMonitor mon;

public ModelSet()
		{
			_models = new Vector();
		}

/// 
/// <summary><para>
/// This default constructor use by replica only.
/// </para>
/// </summary>
/// <seealso cref="Replica"/>
public ModelSet(Replica replica)
		{
			// Kept so that every model added or appended is bound to this replica.
			_models = new Vector();
			_replica = replica;
		}

virtual public int getCount()
		{
			return _models.size();
		}

// The model at position index (the order of add).
virtual public Model getItem(int index)
		{
			return (Model) _models.elementAt(index);
		}

/// 
/// <summary><para>
/// This method return a <see cref="Model"/> of the class having for name the
/// parameter given in entry. If there is not ClassDef associated with this
/// name, this method return null.
/// </para>
/// </summary>
/// <seealso cref="Model"/>
/// <param name="className">java.lang.String, class identifier</param>
/// <returns>Model</returns>
virtual public Model getItem(String className)
		{
			Enumeration lEnum = _models.elements();
			while (lEnum.hasMoreElements())
			{
				Model llModel = (Model) lEnum.nextElement();
				if (llModel.getClassDef().getClassName().Equals(className))
					return llModel;
			}
			return null;
		}

/// 
/// <summary><para>
/// This method add to the current ModelSet a <see cref="Model"/> in
/// the case of the ModelSet already contains a
/// <see cref="Model"/> having the same className, we do
/// not add the new
/// <see cref="Model"/>. In the case de the parameter
/// <see cref="Model"/> is null, we return an exception in
/// case the
/// <see cref="Model"/>'s <see cref="ClassDef"/> is not
/// valid, a ClassDefException is raised. When the
/// <see cref="Model"/> is added to the
/// <see cref="ModelSet"/>, we configure the listeners for
/// the model's instance set and the instance set's class def. We also set the
/// replica of the model.
/// </para>
/// </summary>
	/// <param name="model">Model</param>
	/// <exception cref="com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException"></exception>
	/// <exception cref="com.quavanex.pprgenericws.pprreplica.exceptions.ClassDefException"></exception>
virtual public void add(Model model)
		{
			if (model == null)
				throw new com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException();

			String lClassName = model.getClassDef().getClassName();
			if (getItem(lClassName) != null)
				return;

			_models.addElement(model);
			model.setReplica(_replica);
			try
			{
				model.verify();
			}
			catch
			{
				_models.removeElement(model);
				throw;
			}
			model.addListeners();

			// Any change to the set of classes drops the cached runtime view XSD name.
			if (_replica != null)
				_replica.clearRuntimeViewReference();
		}

/// 
/// <summary><para>
/// This method indicates if the <see cref="ModelSet"/> contains a
/// <see cref="Model"/> having for name the className in entry.
/// </para>
/// </summary>
/// <seealso cref="Model"/>
/// <param name="className">String</param>
/// <returns>boolean</returns>
virtual public bool includes(String className)
		{
			Enumeration lEnum = _models.elements();
			while (lEnum.hasMoreElements())
			{
				Model llModel = (Model) lEnum.nextElement();
				if (llModel.getClassDef().getClassName().Equals(className))
					return true;
			}
			return false;
		}

/// 
/// <summary><para>
/// This method gives the location in the ModelSet of the <see cref="Model"/>
/// associated the <see cref="ClassDef"/> in entry. If the classDef is not
/// found locates in ModelSet, -1 is returned.
/// </para>
/// </summary>
/// <param name="cls">ClassDef</param>
/// <returns>int</returns>
virtual public int indexOf(ClassDef cls)
		{
			if (cls == null)
				return -1;

			for (int i = 0; i < _models.size(); i++)
			{
				Model lModel = (Model) _models.elementAt(i);
				if (lModel.getClassDef() == cls)
					return i;
			}
			return -1;
		}

/// 
/// <summary><para>
/// This method gives the location in the ModelSet of the <see cref="Model"/>.
/// If there is not <see cref="Model"/> for className in the ModelSet, -1 is
/// returned.
/// </para>
/// </summary>
/// <param name="className">String</param>
/// <returns>int</returns>
virtual public int indexOf(String className)
		{
			if (className == null)
				return -1;

			for (int i = 0; i < _models.size(); i++)
			{
				Model lModel = (Model) _models.elementAt(i);
				if (lModel.getClassDef().getClassName().Equals(className))
					return i;
			}
			return -1;
		}

/// 
/// <summary><para>
/// This method remove the <see cref="Model"/> associated with the classDef in
/// entry
/// </para>
/// </summary>
/// <param name="classDef">ClassDef</param>
virtual public void remove(ClassDef classDef)
		{
			int lindex = indexOf(classDef);
			if (lindex != -1)
				remove(lindex);
		}

/// 
/// <summary><para>
/// This method remove the <see cref="Model"/> associated with the className in
/// entry
/// </para>
/// </summary>
/// <param name="className">String</param>
virtual public void remove(String className)
		{
			int lindex = indexOf(className);
			if (lindex != -1)
				remove(lindex);
		}

/// 
/// <summary><para>
/// This method remove the <see cref="Model"/> at the index given in entry
/// </para>
/// </summary>
/// <param name="index">int</param>
virtual public void remove(int index)
		{
			// An index out of range is ignored rather than reported.
			if (index < 0 || index >= _models.size()) return;
			Model lm = (Model) _models.elementAt(index);
			// Listeners are removed before the model leaves the set, the reverse of add.
			lm.removeListeners();
			_models.removeElementAt(index);

			if (_replica != null)
				_replica.clearRuntimeViewReference();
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
			stream.writeObject(_replica);
			stream.writeObject(_models);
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
			_replica = (Replica) stream.readObject();
			_models = (Vector) stream.readObject();
		}

/// <summary>
/// Used after a binary read, which restores models without going through add, so their listeners
/// have to be set up again here.
/// </summary>
public virtual void addBehavior()
		{
			Enumeration elts = _models.elements();
			while (elts.hasMoreElements())
			{
				Model lm = (Model) elts.nextElement();
				lm.addBehavior();
			}
		}

/// 
/// <summary><para>
/// This method append the <see cref="Model"/> in entry to this replica's
/// <see cref="ModelSet"/>. Normally, this method is only used by the parser.
/// In the case the <see cref="Model"/>'s <see cref="ClassDef"/> is already in
/// use, a <see cref="DuplicateNameException"/> is thrown. This method throws a
/// <see cref="com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException"/> if the argument is null.
/// </para>
/// </summary>
/// <seealso cref="DuplicateNameException"/>
/// <seealso cref="Model"/>
/// <param name="model">Model</param>
	/// <exception cref="com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException"></exception>
	/// <exception cref="com.quavanex.pprgenericws.pprreplica.exceptions.DuplicateNameException"></exception>
public virtual void append(Model model)
		{
			if (model == null)
				throw new com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException();

			String lClassName = model.getClassDef().getClassName();

			if (mon.isTracing(3))
				mon.traceText("append Model " + lClassName);
			if (getItem(lClassName) != null)
				throw new DuplicateNameException();

			_models.addElement(model);
			model.setReplica(_replica);
		}

/// <summary>
/// Order matters: models are compared position by position, so the same models in a different order
/// are not equal.
/// </summary>
public virtual bool isEqual(Object obj)
		{
			if (obj == this)
				return true;
			if (obj == null || !(obj is ModelSet)) return false;

			ModelSet msobj = (ModelSet) obj;
			if (_models.size() !=  msobj._models.size())
				return false;

			for (int i = 0; i < _models.size(); i++)
			{
				Model lm = (Model) _models.elementAt(i);
				if (!lm.isEqual(msobj._models.elementAt(i)))
					return false;
			}

			return true;
		}

private java.util.Vector _models;
private Replica _replica;
static  ModelSet()
		{
	mon = MonitorFactory.getMonitor("PPRReplica", typeof(ModelSet).FullName);
		}
	}
}
