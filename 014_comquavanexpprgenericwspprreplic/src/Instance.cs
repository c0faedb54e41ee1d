/*
 * Holds one record of a replicated model: attribute values indexed by each attribute's position in
 * the owning set's class definition, an optional String or byte-array id, and a bit field of
 * created, modified and deleted flags. Every attribute lookup goes through the owning InstanceSet
 * to its Model and ClassDef, so the set must be attached before values are used. Values enter
 * through setValue, which checks type, length and relationship targets unless the parser calls it,
 * and deep-copies composed children. marshall renders them as XML, toString as text, isEqual
 * compares them, and writeObject/readObject stream them in a fixed order.
 */
using System;
using java.lang;
namespace com.quavanex.pprgenericws.pprreplica
{
    using ArgumentException = com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentException;
    using ArgumentNullException = com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentNullException;
    using LengthConstraintException = com.quavanex.pprgenericws.pprreplica.exceptions.LengthConstraintException;
    using ReplicaException = com.quavanex.pprgenericws.pprreplica.exceptions.ReplicaException;
    using RelationshipException = com.quavanex.pprgenericws.pprreplica.exceptions.RelationshipException;
    using ByteArrayInputStream = java.io.ByteArrayInputStream;
    using ByteArrayOutputStream = java.io.ByteArrayOutputStream;
    using IOException = java.io.IOException;
    using InputStream = java.io.InputStream;
    using OutputStream = java.io.OutputStream;
    using Writer = java.io.Writer;
    using Util = com.quavanex.catjsystem.catjsyxmlparser.Util;
    /// <summary>
    /// Implements Streamable so instances travel through the binary object streams via writeObject
    /// and readObject below.
    /// </summary>
    public class Instance : com.quavanex.catjsystem.binarystream.Streamable
    {
        /// <summary>
        /// The flags are bit positions, not masks: CREATED tests bit 1 (value 2), MODIFIED bit 2
        /// (value 4), DELETED bit 3 (value 8), so a state of 6 means created and modified.
        /// </summary>
        private const int CREATED = 1;

        private const int MODIFIED = 2;

        private const int DELETED = 3;

        /// <summary>
        /// Owning set; name lookups, getClassDef, marshall and toString all dereference it, so
        /// these fail on an instance whose set was never attached.
        /// </summary>
        private InstanceSet _set;

        /// <summary>
        /// Values by attribute index, where a null slot means not valuated; allocated lazily by
        /// setValue and possibly shorter than the attribute list, which the index readers treat as
        /// unvaluated.
        /// </summary>
        private System.Object[] _items;

        /// <summary>
        /// A String or a byte array when set through setID; toString prints the byte form as
        /// base64.
        /// </summary>
        private System.Object _id;

        /// <summary>
        /// Combination of the flag masks; zero means no pending change, the value
        /// InstanceSet.commit restores.
        /// </summary>
        private System.SByte _state = 0;

        public Instance()
        {
            // A new instance starts flagged as created, giving state 2.
            _state = 1 << CREATED;
        }

        /*package*/
        public Instance(bool bFromParser)
        {
        }

        public virtual System.Object getValue(System.String attributeName)
        {
            // Name lookups resolve to the attribute's position in the class definition; unknown
            // names throw, whereas the index overload returns null for a bad index.
            int i = _set.getModel().getClassDef().getAttributes().indexOf(attributeName);
            if (i == - 1)
                throw new ArgumentException("attribute " + attributeName + " not defined");
            return getValue(i);
        }

        public virtual System.Object getValue(int attributeIndex)
        {
            // Out-of-range or never-allocated slots read as null, the same as an unvaluated
            // attribute.
            if (_items == null || attributeIndex < 0 || attributeIndex >= _items.Length)
                return null;
            return _items[attributeIndex];
        }

        public virtual void  clearValue(System.String attributeName)
        {
            int i = _set.getModel().getClassDef().getAttributes().indexOf(attributeName);
            if (i == - 1)
                throw new ArgumentException("attribute " + attributeName + " not defined");
            clearValue(i);
        }

        public virtual void  clearValue(int attributeIndex)
        {
            // Clearing an index past the allocated array does nothing, and the modified flag is
            // not set here.
            if (_items == null || attributeIndex < 0 || attributeIndex >= _items.Length)
                return ;
            _items[attributeIndex] = null;
        }

        public virtual void  setValue(System.String attributeName, System.Object value)
        {
            int i = _set.getModel().getClassDef().getAttributes().indexOf(attributeName);
            if (i == - 1)
                throw new ArgumentException("attribute " + attributeName + " not defined");
            setValue(i, value);
        }

        public virtual void  setValue(int attributeIndex, System.Object value)
        {
            // Public index-based writes go through full validation and mark the instance modified.
            setValue(attributeIndex, value, false);
        }

        /*package*/
        public virtual void  setValue(System.String attributeName, System.Object value, bool bFromParser)
        {
            int i = _set.getModel().getClassDef().getAttributes().indexOf(attributeName);
            if (i == - 1)
                throw new ArgumentException("attribute " + attributeName + " not defined");
            setValue(i, value, bFromParser);
        }

        /*package*/
        public virtual void  setValue(int attributeIndex, System.Object value, bool bFromParser)
        {
            // Null is never stored through this path; clearValue is the way to unset a value.
            if (value == null)
                throw new ArgumentNullException();

            com.quavanex.pprgenericws.pprreplica.AttributeDefList ADList = _set.getModel().getClassDef().getAttributes();
            AttributeDef attrDef = ADList.getItem(attributeIndex);
            AttributeType attrType = attrDef.getAttributeType();
            // Parser-sourced values skip the type check, but the length constraint below applies
            // to both paths; a length of -1 means unlimited.
            if (!bFromParser && !attrType.isValidObject(attrDef.isMultiValuated(), value))
                throw new ArgumentException("AttributeType " + attrType.getName() + " expected");
            int length = attrDef.getLength();
            if (length != - 1 && !attrType.isLengthConstraintVerified(attrDef.isMultiValuated(), length, value))
                throw new LengthConstraintException("length limited to " + length);

            // Reached only after the value passed the type and length checks, so a rejected value
            // never reaches this call.
            attrDef.@lock();

            System.Object theObject = value;
            // Relationship targets are checked against the attribute's allowed target class UUIDs
            // and class names; at least one of the two lists must exist, and a missing one is
            // treated as empty.
            if (!bFromParser && attrType == com.quavanex.pprgenericws.pprreplica.AttributeType.Relationship)
            {
                System.String[] attrIDs = getClassDef().getAttributes().getItem(attributeIndex).getTargetRefs();
                System.String[] attrNames = getClassDef().getAttributes().getItem(attributeIndex).getTargetNames();
                if (attrNames == null && attrIDs == null)
                    throw new RelationshipException();
                if (attrNames == null)
                    attrNames = new System.String[0];
                if (attrIDs == null)
                    attrIDs = new System.String[0];
                // A single-valued relationship is wrapped in a one-element array so the same loop
                // checks both shapes.
                Instance[] instances;
                if (attrDef.isMultiValuated())
                    instances = (Instance[]) theObject;
                else
                    instances = new Instance[]{(Instance) theObject};
                for (int i = 0; i < instances.Length; i++)
                {
                    bool isOk = false;
                    ModelSet models = _set.getModel().getReplica().getModels();
                    ClassDef cd = instances[i].getClassDef();
                    // Walks up each target's superclass chain through the replica's model set
                    // until a UUID or class name matches or there is no super name, so subclasses
                    // of an allowed class are accepted. Example: allowed names {Vehicle}, target
                    // class Car with super Vehicle: Car fails, the loop moves to Vehicle and
                    // matches.
                    while (true)
                    {
                        System.String reference = cd.getUuid();
                        for (int j = 0; j < attrIDs.Length; j++)
                        {
                            if (attrIDs[j].Equals(reference))
                            {
                                isOk = true;
                                break;
                            }
                        }
                        System.String theName = cd.getClassName();
                        for (int j = 0; j < attrNames.Length; j++)
                        {
                            if (attrNames[j].Equals(theName))
                            {
                                isOk = true;
                                break;
                            }
                        }
                        if (isOk || cd.getSuperName() == null)
                        {
                            break;
                        }
                        cd = models.getItem(cd.getSuperName()).getClassDef();
                    }
                    // One target outside the allowed classes rejects the whole value, and nothing
                    // has been stored yet at this point.
                    if (!isOk)
                        throw new RelationshipException();
                }
                // For compositions neither the caller's array nor its instances are kept: the
                // array is copied and each child deep-cloned, so later changes to the caller's
                // objects do not reach this owner.
                if (attrDef.getAggregationType() == AggregationType.Composition)
                {
                    instances = (Instance[]) instances.Clone();
                    for (int j = 0; j < instances.Length; j++)
                        instances[j] = instances[j].cloneInstance();
                    if (attrDef.isMultiValuated())
                        theObject = instances;
                    else
                        theObject = instances[0];
                }
            }

            // Example: with 3 attributes the first write allocates 3 slots; a later write at index
            // 4 grows the array to 5, copying the old slots.
            if (_items == null)
                _items = new System.Object[ADList.getCount()];
            if (_items.Length <= attributeIndex)
            {
                System.Object[] temp = _items;
                _items = new System.Object[attributeIndex + 1];
                System.Array.Copy(temp, 0, _items, 0, temp.Length);
            }
            _items[attributeIndex] = theObject;
            // Parser loads leave the state flags untouched so freshly read data does not appear
            // modified.
            if (!bFromParser)
                _state = System.Convert.ToSByte(_state | (1 << MODIFIED));
        }

        public virtual bool isValuated(int attributeIndex)
        {
            if (_items == null || attributeIndex < 0 || attributeIndex >= _items.Length)
                return false;
            return _items[attributeIndex] != null;
        }

        public virtual bool isValuated(System.String attributeName)
        {
            // An unknown name gives -1, which the range check turns into false instead of an
            // exception.
            return isValuated(_set.getModel().getClassDef().getAttributes().indexOf(attributeName));
        }

        public virtual ClassDef getClassDef()
        {
            return _set.getModel().getClassDef();
        }

        /*package*/
        public virtual void  setInstanceSet(InstanceSet set)
        {
            _set = set;
        }

        /*package*/
        public virtual InstanceSet getInstanceSet()
        {
            return _set;
        }

        /*package*/
        public virtual void  marshall(Writer iWriter, Replica replica)
        {
            // Emits each valuated attribute as XML elements named by its encoded name, one element
            // per value, in attribute-definition order; unvaluated attributes produce nothing.
            com.quavanex.pprgenericws.pprreplica.AttributeDefList ADList = _set.getModel().getClassDef().getAttributes();
            for (int i = 0; i < ADList.getCount(); i++)
            {
                if (!isValuated(i))
                    continue;
                AttributeDef attrDef = ADList.getItem(i);
                System.String attrName = attrDef.getXmlEncodedName();
                AttributeType attrType = attrDef.getAttributeType();
                if (attrType == AttributeType.Relationship)
                {
                    // Shared relationships are written as the replica's reference id for each
                    // target, so the target itself is not nested.
                    if (attrDef.getAggregationType() == AggregationType.Shared)
                    {
                        Instance[] instances;
                        if (attrDef.isMultiValuated())
                            instances = (Instance[]) getValue(i);
                        else
                            instances = new Instance[]{(Instance) getValue(i)};
                        for (int j = 0; j < instances.Length; j++)
                        {
                            iWriter.write("<" + attrName + ">");
                            iWriter.write(Util.encodeValue(replica.getReferenceID(instances[j])));
                            iWriter.write("</" + attrName + ">");
                        }
                    }
                    else
                    {
                        Instance[] instances;
                        if (attrDef.isMultiValuated())
                            instances = (Instance[]) getValue(i);
                        else
                            instances = new Instance[]{(Instance) getValue(i)};
                        for (int j = 0; j < instances.Length; j++)
                        {
                            iWriter.write("<" + attrName + ">");
                            // Composed children are nested in full, marshalled by their own model
                            // under their encoded class name inside the attribute element.
                            Model model = instances[j]._set.getModel();
                            System.String className = Util.encodeName(model.getClassDef().getClassName());
                            model.marshall(iWriter, className, instances[j]);
                            iWriter.write("</" + attrName + ">");
                        }
                    }
                }
                else if (attrDef.isMultiValuated())
                {
                    // Example: a multi-valued string attribute tag holding {a, b} yields
                    // <tag>a</tag><tag>b</tag>, each value escaped by Util.encodeValue.
                    if (attrType == AttributeType.String)
                    {
                        System.String[] strs = (System.String[]) _items[i];
                        for (int j = 0; j < strs.Length; j++)
                        {
                            iWriter.write('<');
                            iWriter.write(attrName);
                            iWriter.write('>');
                            iWriter.write(Util.encodeValue(strs[j]));
                            iWriter.write("</");
                            iWriter.write(attrName);
                            iWriter.write('>');
                        }
                    }
                    else
                    {
                        // Non-string values are written as the attribute type renders them,
                        // without going through encodeValue.
                        System.String[] values = attrType.getStringsFromObject(_items[i]);
                        for (int j = 0; j < values.Length; j++)
                        {
                            iWriter.write('<');
                            iWriter.write(attrName);
                            iWriter.write('>');
                            iWriter.write(values[j]);
                            iWriter.write("</");
                            iWriter.write(attrName);
                            iWriter.write('>');
                        }
                    }
                }
                else
                {
                    iWriter.write('<');
                    iWriter.write(attrName);
                    iWriter.write('>');
                    if (attrType == AttributeType.String)
                        iWriter.write(Util.encodeValue((System.String) _items[i]));
                    else
                        iWriter.write(attrType.getStringFromObject(_items[i]));
                    iWriter.write("</");
                    iWriter.write(attrName);
                    iWriter.write('>');
                }
            }
        }

        public virtual System.Object getID()
        {
            return _id;
        }

        public virtual void  setID(System.Object id)
        {
            // A null id is rejected too, since it is neither a String nor a byte array.
            if (!(id is System.String) && !(id is System.SByte[]))
                throw new ArgumentException("invalid id; must be String or byte array");
            _id = id;
        }

        public  virtual void  writeObject(com.quavanex.catjsystem.binarystream.ObjectOutputStream stream)
        {
            // readObject must consume the fields in exactly this order: set, values, id, then the
            // state byte.
            stream.writeObject(_set);
            stream.writeObject(_items);
            stream.writeObject(_id);
            stream.writeByte(_state);
        }

        public  virtual void  readObject(com.quavanex.catjsystem.binarystream.ObjectInputStream stream)
        {
            _set = (InstanceSet) stream.readObject();
            _items = (System.Object[]) stream.readObject();
            _id = stream.readObject();
            _state = stream.readByte();
        }

        /*package*/
        public virtual void  removeValueAt(int index)
        {
            // Shifts later values left by one and nulls the last slot, keeping the array length.
            // Example: [a, b, c] with index 1 becomes [a, c, null].
            if (_items == null || index < 0 || index >= _items.Length)
                return ;
            int nb = _items.Length - index - 1;
            if (nb > 0)
                System.Array.Copy(_items, index + 1, _items, index, nb);
            _items[_items.Length - 1] = null;
        }

        /*package*/
        public virtual void  insertNullAt(int index)
        {
            // An index at or beyond the current length is ignored, so no slot can be opened after
            // the last one.
            if (_items == null || index < 0 || index >= _items.Length)
                return ;
            // If the last slot holds a value the array grows by one, otherwise the trailing null
            // is dropped by shifting. Example: [a, b, c] at 1 gives [a, null, b, c]; [a, b, null]
            // at 0 gives [null, a, b].
            if (_items[_items.Length - 1] != null)
            {
                System.Object[] temp = _items;
                _items = new System.Object[temp.Length + 1];
                if (index != 0)
                    System.Array.Copy(temp, 0, _items, 0, index);
                int nb = temp.Length - index;
                if (nb > 0)
                    System.Array.Copy(temp, index, _items, index + 1, nb);
            }
            else
            {
                System.Array.Copy(_items, index, _items, index + 1, _items.Length - index - 1);
                _items[index] = null;
            }
        }

        public override System.String ToString()
        {
            return toString(true);
        }

        public virtual System.String toString(bool bIdentity)
        {
            System.Text.StringBuilder buffer = new System.Text.StringBuilder();
            buffer.Append("Instance");
            // Passing false leaves out identity hash codes so two distinct instances with the same
            // content print the same text, which isEqual relies on.
            if (bIdentity)
                buffer.Append(System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this));
            if (_id != null)
            {
                buffer.Append(' ');
                if (_id is System.String)
                    buffer.Append((System.String) _id);
                else
                    buffer.Append(Util.base64((System.SByte[]) _id));
            }
            // Example: toString(false) on an instance with id k1, only the created flag, and one
            // attribute name whose type renders its value as x yields Instance k1 Created[name=x].
            if (_state != 0)
            {
                if (isCreated())
                    buffer.Append(" Created");
                if (isModified())
                    buffer.Append(" Modified");
                if (isDeleted())
                    buffer.Append(" Deleted");
            }
            buffer.Append('[');
            com.quavanex.pprgenericws.pprreplica.AttributeDefList ADList = _set.getModel().getClassDef().getAttributes();
            // Becomes true once the first pair is written, so a separator precedes every later
            // pair.
            bool bFirst = false;
            for (int i = 0; i < ADList.getCount(); i++)
            {
                if (isValuated(i))
                {
                    if (bFirst)
                        buffer.Append(", ");
                    bFirst = true;
                    AttributeDef attrDef = ADList.getItem(i);
                    buffer.Append(attrDef.getAttributeName());
                    buffer.Append('=');
                    AttributeType attrType = attrDef.getAttributeType();
                    if (attrType == AttributeType.Relationship)
                    {
                        Instance[] instances = null;
                        if (!attrDef.isMultiValuated())
                            instances = new Instance[]{(Instance) getValue(i)};
                        else
                        {
                            instances = (Instance[]) getValue(i);
                            buffer.Append('(');
                        }
                        for (int j = 0; j < instances.Length; j++)
                        {
                            if (j != 0)
                                buffer.Append(", ");
                            // Shared targets print only as Instance plus an optional hash code,
                            // without recursing into them; composed children print their full text
                            // recursively.
                            if (attrDef.getAggregationType() == AggregationType.Shared)
                            {
                                buffer.Append("Instance");
                                if (bIdentity)
                                {
                                    buffer.Append(System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(instances[j]));
                                }
                            }
                            else
                                buffer.Append(instances[j].toString(bIdentity));
                        }
                        if (attrDef.isMultiValuated())
                            buffer.Append(')');
                    }
                    else
                    {
                        System.String[] values;
                        if (!attrDef.isMultiValuated())
                            values = new System.String[]{attrType.getStringFromObject(getValue(i))};
                        else
                        {
                            values = attrType.getStringsFromObject(getValue(i));
                            buffer.Append('(');
                        }
                        for (int j = 0; j < values.Length; j++)
                        {
                            if (j != 0)
                                buffer.Append(", ");
                            buffer.Append(values[j]);
                        }
                        if (attrDef.isMultiValuated())
                            buffer.Append(')');
                    }
                }
            }
            buffer.Append(']');
            return buffer.ToString();
        }

        private Instance cloneInstance()
        {
            // Id, set and state are copied as they are, so the clone keeps the source's flags; the
            // constructor's created flag is overwritten.
            Instance instance = new Instance();
            instance._id = _id;
            instance._set = _set;
            instance._state = _state;
            if (_items == null)
            {
                instance._items = _items;
                return instance;
            }
            int nb = _items.Length;
            System.Object[] storedValues = new System.Object[nb];
            AttributeDefList attrDefs = _set.getModel().getClassDef().getAttributes();
            // Relationship values are moved out of the source for the moment so the binary
            // round-trip below copies only plain values, not linked instances.
            for (int i = 0; i < nb; i++)
            {
                if (_items[i] != null)
                {
                    AttributeDef attrDef = attrDefs.getItem(i);
                    AttributeType attrType = attrDef.getAttributeType();
                    if (attrType == AttributeType.Relationship)
                    {
                        storedValues[i] = _items[i];
                        _items[i] = null;
                    }
                }
            }
            try
            {
                // Writing the value array out and reading it back yields a deep copy of the
                // non-relationship values.
                ByteArrayOutputStream byteOut = new ByteArrayOutputStream();
                com.quavanex.catjsystem.binarystream.ObjectOutputStream os = new com.quavanex.catjsystem.binarystream.ObjectOutputStream(byteOut, false);
                os.writeObject(_items);
                os.finish();
                ByteArrayInputStream byteIn = new ByteArrayInputStream(byteOut.toByteArray());
                com.quavanex.catjsystem.binarystream.ObjectInputStream objectIn = new com.quavanex.catjsystem.binarystream.ObjectInputStream(byteIn, false);
                instance._items = (System.Object[]) objectIn.readObject();
                objectIn.finish();
            }
            catch (IOException e)
            {
                e.printStackTrace();
            }
            // Restores the set-aside relationship values on the source, then gives the clone
            // recursively cloned composed children and the very same shared target objects.
            for (int i = 0; i < nb; i++)
            {
                if (storedValues[i] != null)
                {
                    _items[i] = storedValues[i];
                    AttributeDef attrDef = attrDefs.getItem(i);
                    if (attrDef.getAggregationType() == AggregationType.Composition)
                    {
                        Instance[] underlyingInstances = null;
                        if (!attrDef.isMultiValuated())
                            underlyingInstances = new Instance[]{(Instance) _items[i]};
                        else
                            underlyingInstances = (Instance[]) _items[i];
                        Instance[] instances = new Instance[underlyingInstances.Length];
                        for (int j = 0; j < underlyingInstances.Length; j++)
                            instances[j] = underlyingInstances[j].cloneInstance();
                        if (attrDef.isMultiValuated())
                            instance._items[i] = instances;
                        else
                            instance._items[i] = instances[0];
                    }
                    else
                        instance._items[i] = _items[i];
                }
            }
            return instance;
        }

        public virtual bool isEqual(System.Object obj)
        {
            // Equality ignores id and state; it compares value slots one by one, using this
            // instance's attribute definitions for both sides.
            if (obj == this)
                return true;
            if (obj == null || !(obj is Instance))
                return false;
            Instance instance = (Instance) obj;

            if (_items == null)
            {
                if (instance._items != null)
                    return false;
            }
            else
            {
                if (instance._items == null)
                    return false;
                // Arrays of different lengths are unequal even if the extra slots are all null.
                if (_items.Length != instance._items.Length)
                    return false;
                AttributeDefList attrDefs = _set.getModel().getClassDef().getAttributes();
                for (int i = 0; i < _items.Length; i++)
                {
                    if (_items[i] == null && instance._items[i] == null)
                    {
                        continue;
                    }
                    if (_items[i] == null)
                        return false;
                    if (instance._items[i] == null)
                        return false;
                    AttributeDef attrDef = attrDefs.getItem(i);
                    AttributeType attrType = attrDef.getAttributeType();
                    if (attrDef.isMultiValuated())
                    {
                        if (attrType == AttributeType.Relationship)
                        {
                            Instance[] instances1 = (Instance[]) _items[i];
                            Instance[] instances2 = (Instance[]) instance._items[i];
                            if (instances1.Length != instances2.Length)
                                return false;
                            // Related instances are compared by their identity-free text, so
                            // composed children compare by content while shared targets render as
                            // just Instance and compare only by count.
                            for (int j = 0; j < instances1.Length; j++)
                                if (!instances1[j].toString(false).Equals(instances2[j].toString(false)))
                                    return false;
                        }
                        else
                        {
                            System.String[] values1 = attrType.getStringsFromObject(_items[i]);
                            System.String[] values2 = attrType.getStringsFromObject(instance._items[i]);
                            if (values1.Length != values2.Length)
                                return false;
                            for (int j = 0; j < values1.Length; j++)
                                if (!values1[j].Equals(values2[j]))
                                    return false;
                        }
                    }
                    else
                    {
                        if (attrType == AttributeType.Relationship)
                        {
                            Instance i1 = (Instance) _items[i];
                            Instance i2 = (Instance) instance._items[i];
                            if (!i1.toString(false).Equals(i2.toString(false)))
                                return false;
                        }
                        else
                        {
                            // Single values compare by the type's string rendering rather than by
                            // object equality.
                            System.String s1 = attrType.getStringFromObject(_items[i]);
                            System.String s2 = attrType.getStringFromObject(instance._items[i]);
                            if (!s1.Equals(s2))
                                return false;
                        }
                    }
                }
            }
            return true;
        }

        public virtual bool isCreated()
        {
            return (_state & (1 << CREATED)) != 0;
        }

        public virtual bool isModified()
        {
            return (_state & (1 << MODIFIED)) != 0;
        }

        public virtual bool isDeleted()
        {
            return (_state & (1 << DELETED)) != 0;
        }

        /*package*/
        public virtual void  delete()
        {
            // Sets the deleted flag and drops all values; the instance stays in its set until
            // InstanceSet.commit removes it.
            _state = System.Convert.ToSByte(_state | (1 << DELETED));
            _items = null;
        }

        /*package*/
        public virtual System.SByte getState()
        {
            return _state;
        }

        /*package*/
        public virtual void  setState(System.SByte state)
        {
            // Overwrites all flags at once; commit passes zero to clear pending changes.
            _state = state;
        }
    }
}
