/*
 * Keeps the instances of one Model in insertion order and links each added instance back to this
 * set, which instances need for every attribute lookup. Removal is deferred: remove and removeAll
 * only mark instances deleted, and commit later purges the deleted ones and clears the flags of
 * the rest. As a replica listener, fireEvent keeps every instance's value slots aligned when
 * attributes are inserted or removed, and the set streams its vector and model in a fixed order.
 */
using System;
using java.lang;
namespace com.quavanex.pprgenericws.pprreplica
{
    using ArgumentNullException = com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException;
    public class InstanceSet : com.quavanex.catjsystem.binarystream.Streamable, IReplicaListener
    {
        /// <summary>
        /// Instance order here is the order isEqual compares in.
        /// </summary>
        private java.util.Vector _items;

        private Model _model;

        public InstanceSet()
        {
            _items = new java.util.Vector();
        }

        /*package*/
        public InstanceSet(Model model)
        {
            _items = new java.util.Vector();
            _model = model;
        }

        /*package*/
        public virtual void  add(Instance instance)
        {
            if (instance == null)
                throw new ArgumentNullException();
            _items.addElement(instance);
            instance.setInstanceSet(this);
        }

        public virtual int indexOf(Instance instance)
        {
            return _items.indexOf(instance, 0);
        }

        public virtual void  remove(Instance instance)
        {
            // An absent instance gives -1, which remove(int) ignores.
            remove(indexOf(instance));
        }

        public virtual void  remove(int index)
        {
            // Only marks the instance deleted; it stays counted and reachable through getItem
            // until commit.
            if (index < 0 || index >= _items.size())
                return ;
            ((Instance) _items.elementAt(index)).delete();
        }

        /*package*/
        public virtual void  removeInternal(Instance instance)
        {
            // Unlike remove, takes the instance out of the vector at once without touching its
            // state.
            int index = _items.indexOf(instance);
            if (index != - 1)
                _items.removeElementAt(index);
        }

        public virtual int getCount()
        {
            return _items.size();
        }

        public virtual Instance getItem(int index)
        {
            return (Instance) _items.elementAt(index);
        }

        public virtual void  removeAll()
        {
            // Indexes stay valid through the loop because remove only marks instances and never
            // shrinks the vector.
            for (int i = 0; i < _items.size(); i++)
                remove(i);
        }

        public  virtual void  writeObject(com.quavanex.catjsystem.binarystream.ObjectOutputStream stream)
        {
            // readObject reads back in this same order: vector, then model.
            stream.writeObject(_items);
            stream.writeObject(_model);
        }

        public  virtual void  readObject(com.quavanex.catjsystem.binarystream.ObjectInputStream stream)
        {
            _items = (java.util.Vector) stream.readObject();
            _model = (Model) stream.readObject();
        }

        public virtual void  fireEvent(System.Object source, int what, int index)
        {
            java.util.Enumeration elements = _items.elements();
            while (elements.hasMoreElements())
            {
                Instance instance = (Instance) elements.nextElement();
                // A code of 1 opens a null slot at index in every instance and 2 removes that
                // slot; other codes do nothing.
                if (what == 1)
                    instance.insertNullAt(index);
                else if (what == 2)
                    instance.removeValueAt(index);
            }
        }

        /*package*/
        public virtual Model getModel()
        {
            return _model;
        }

        public virtual bool isEqual(System.Object obj)
        {
            if (obj == this)
                return true;
            if (obj == null || !(obj is InstanceSet))
                return false;
            InstanceSet instanceSet = (InstanceSet) obj;

            if (_items.size() != instanceSet._items.size())
                return false;
            // Compared pairwise by position, so the same instances in another order are unequal.
            for (int i = 0; i < _items.size(); i++)
                if (!((Instance) _items.elementAt(i)).isEqual(instanceSet._items.elementAt(i)))
                    return false;
            return true;
        }

        /*package*/
        public virtual void  commit()
        {
            // Enumerates a copy because deleted instances are removed from _items during the loop.
            java.util.Vector copy = new java.util.Vector();
            for (int i = 0; i < _items.size(); i++)
                copy.addElement(_items.elementAt(i));
            java.util.Enumeration elements = copy.elements();
            while (elements.hasMoreElements())
            {
                Instance instance = (Instance) elements.nextElement();
                // Deleted instances leave the set; every other instance has its flags cleared to
                // zero.
                if (instance.isDeleted())
                    _items.removeElement(instance);
                else
                    instance.setState(0);
            }
        }
    }
}
