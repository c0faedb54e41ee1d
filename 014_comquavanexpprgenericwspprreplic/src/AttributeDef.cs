/*
 * Holds the definition of one attribute of a class: name, type, visibility, access mode, mandatory
 * and multi-valued flags, length, optional uuid, unicity and comment, plus aggregation kind and
 * target names for relationships. Most setters throw AttributeDefLockException once @lock has been
 * called. marshall turns the definition into an xs:element declaration, using encodeType to
 * register length-restricted types with the Replica and appendAttributes to add fixed metadata
 * attributes. writeObject and readObject stream the fields in one fixed order, and isEqual
 * compares two definitions field by field.
 */
using System;
using java.lang;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.pprgenericws.pprreplica.exceptions;
using Visibility = com.quavanex.pprgenericws.pprreplica.dsattributes.Visibility;
using AccessMode = com.quavanex.pprgenericws.pprreplica.dsattributes.AccessMode;
using com.quavanex.pprgenericws.pprreplica.dsattributes;

namespace com.quavanex.pprgenericws.pprreplica
{
    /// <summary>
    ///  Define an attribute so all information it carries about types,access and mode
    /// visibility and so on...
    /// </summary>
    public class AttributeDef : Streamable
    {
        private static com.quavanex.catjsystem.catjsymonitor.CATIMonitor mon = com.quavanex.catjsystem.catjsymonitor.CATMonitorInitializer.getMonitor(typeof(AttributeDef));

        /// <summary>
        /// The name of this attribute.
        /// </summary>
        private System.String _attributeName;

        /// <summary>
        /// Optimization.
        /// </summary>
        private System.String _attributeXmlEncodedName;

        /// <summary>
        /// The type of this attribute.
        /// </summary>
        private AttributeType _attributeType;

        /// <summary>
        /// software attributes visibility. 
        /// </summary>
        private Visibility _visibility = null;

        /// <summary>
        /// software access mode.
        /// </summary>
        private AccessMode _accessMode = null;

        /// <summary>
        /// check if this attribute is mandatory.
        /// false by default.
        /// </summary>
        private bool _isMandatory;

        /// <summary>
        /// Length of an attribute (means nothing if not string)
        /// </summary>
        private int _length;

        /// <summary>
        /// Optional uuid.
        /// </summary>
        private Uuid _uuid = null;

        /// <summary>
        /// The Association Type if it's a relation.
        /// </summary>
        private AggregationType _aggregationType = null;

        /// <summary>
        /// If this attribute can have more than one value of this attribute type.
        /// </summary>
        private bool _isMultivaluated;

        /// <summary>
        /// A flag controlling attributeDef mutation.
        /// </summary>
        private bool _lock = false;

        /// <summary>
        /// The listed target names, non <code>null</code> for RELATIONSHIP 
        /// attributes only.
        /// </summary>
        private System.String[] _targets = null;

        /// <summary>
        /// The target refs, non <code>null</code> for RELATIONSHIP attributes
        /// only.
        /// </summary>
        private System.String[] _targetRefs = null;

        /// <summary>
        ///  The optional comment
        /// </summary>
        private System.String _CAAComment = null;

        /// <summary>
        /// Optional attribute unicity.
        /// </summary>
        private java.lang.Boolean _isUnique = null;

        /// <summary>
        /// Owning class definition, set through setClassDef. It is streamed by writeObject but not
        /// compared by isEqual.
        /// </summary>
        private ClassDef _classDef = null;

        /// <summary>
        /// Leaves name, encoded name and type null; only setAttributeType or readObject fill any of
        /// them afterwards. A length of -1 means no length, as encodeType and ToString read it.
        /// </summary>
        public AttributeDef()
        {
            _lock = false;
            this._isMandatory = false;
            this._length = -1;
            this._isMultivaluated = false;
        }

        /// <summary> 
        /// Creates an attribute definition using a String that describes the name and 
        /// another that describes the type of this attribute.
        /// </summary>
        /// <param name="attributeName">The name of this new attribute <CODE>AttributeDef</CODE></param>
        /// <param name="type">The type of this new attribute <CODE>AttributeDef</CODE></param>
        /// <throws>  ArgumentException if attribute name or type value are not or not correctly specified. </throws>
        public AttributeDef(System.String attributeName, AttributeType type)
        {
            _lock = false;
            this._isMandatory = false;
            this._length = -1;
            this._isMultivaluated = false;

            // A null or empty name, or a null type, throws this package's ArgumentException, not
            // the system one.
            if (attributeName == null || attributeName.Length == 0)
                throw new com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentException("attribute name have one character at least");
            if (type == null)
                throw new com.quavanex.pprgenericws.pprreplica.exceptions.ArgumentException("AttributeType cannot be null");

            if (mon.isTracing(9))
                mon.traceText("new AttributeDef " + attributeName + " " + type.getName());

            this._attributeName = StringPool.addString(attributeName);
            // The encoded name is computed once here and reused as the element name in marshall.
            // readObject recomputes it rather than streaming it.
            this._attributeXmlEncodedName = StringPool.addString(Util.encodeName(attributeName));
            this._attributeType = type;
        }

        public virtual System.String getAttributeName()
        {
            return _attributeName;
        }

        [com.ms.vjsharp.cor.JavaFlags(4)]
        public virtual System.String getXmlEncodedName()
        {
            return _attributeXmlEncodedName;
        }

        public virtual AttributeType getAttributeType()
        {
            return this._attributeType;
        }

        [com.ms.vjsharp.cor.JavaFlags(4)]
        public virtual void setAttributeType(AttributeType type)
        {
            // Same guard as the other setters of the core definition: after @lock, any change
            // throws AttributeDefLockException.
            if (this._lock)
                throw new AttributeDefLockException();
            this._attributeType = type;
        }

        public virtual ClassDef getClassDef()
        {
            return _classDef;
        }

        public virtual bool isMandatory()
        {
            return this._isMandatory;
        }

        public virtual void setMandatory(bool value)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            this._isMandatory = value;
        }

        public virtual Visibility getSoftwareVisibility()
        {
            return _visibility;
        }

        public virtual void setSoftwareVisibility(Visibility visibility)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            this._visibility = visibility;
        }

        public virtual AccessMode getAccessMode()
        {
            return _accessMode;
        }

        public virtual void setAccessMode(AccessMode mode)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            this._accessMode = mode;
        }

        public virtual int getLength()
        {
            return _length;
        }

        public virtual void setLength(int length)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            this._length = length;
        }

        public virtual void setUuid(System.String uuid)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            // Each call replaces the uuid with a new Uuid object; getUuid returns null until one
            // is set.
            this._uuid = new Uuid(uuid, true);
        }

        public virtual System.String getUuid()
        {
            return (_uuid != null) ? _uuid.getUuid() : null;
        }

        public virtual bool isMultiValuated()
        {
            return _isMultivaluated;
        }

        public virtual void setMultiValuation(bool value)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            _isMultivaluated = value;
        }

        public virtual void setAggregationType(AggregationType aggregationType)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            this._aggregationType = aggregationType;
        }

        public virtual AggregationType getAggregationType()
        {
            // A relationship with no explicit kind reports Shared. The raw field stays null, which
            // writeObject streams as 0 and isEqual compares as it is.
            if (this._attributeType == AttributeType.Relationship && this._aggregationType == null)
                return AggregationType.Shared;
            return this._aggregationType;
        }

        public virtual void setTargetNames(System.String[] targets)
        {
            // Copies the array and passes each name through StringPool.addString, so later changes
            // to the caller's array do not reach this object; null clears the targets. Unlike the
            // core setters, this one does not check the lock.
            if (targets != null)
            {
                this._targets = new System.String[targets.Length];
                for (int i = 0; i < targets.Length; i++)
                    this._targets[i] = StringPool.addString(targets[i]);
            }
            else
                _targets = targets;
        }

        public virtual System.String[] getTargetNames()
        {
            return _targets;
        }

        public virtual void setTargetRefs(System.String[] targets)
        {
            // Keeps the caller's array itself, not a copy, and does not check the lock.
            this._targetRefs = targets;
        }

        public virtual System.String[] getTargetRefs()
        {
            return _targetRefs;
        }

        [com.ms.vjsharp.cor.JavaFlags(4)]
        public virtual void setClassDef(ClassDef cls)
        {
            // Stores the owner without checking the lock.
            _classDef = cls;
        }

        /// <summary>
        /// Serializes this object into iWriter in a binary stream.
        /// </summary>
        /// <param name="iWriter">Stream in which this attribute should be serialized.</param>
        [com.ms.vjsharp.cor.JavaFlags(4), com.ms.vjsharp.cor.JavaThrownExceptions("1;java/io/IOException;")]
        public virtual void marshall(java.io.Writer iWriter, Replica replica)
        {
            // write the xsd name encoded.
            iWriter.write("<xs:element name=\"" + this._attributeXmlEncodedName);

            // write the mandatory option
            iWriter.write("\" minOccurs=\"" + (this._isMandatory ? "1" : "0") + "\"");

            // check if multivaluated
            if (_isMultivaluated)
                iWriter.write(" maxOccurs=\"unbounded\"");

            // Writes one of three shapes. A composition relationship becomes a complex type
            // accepting any child under lax processing, followed by the metadata attributes.
            // Otherwise, if any metadata exists, the element gets simple content extending the
            // encoded type plus those attributes. With no metadata it is one self-closing element
            // carrying the type. Example: an optional single-valued String of length 20 with
            // nothing else set writes the encoded name, minOccurs="0" and type="str20"/>.
            if (this._attributeType == AttributeType.Relationship
                && this._aggregationType == AggregationType.Composition)
            {
                // Closes the start tag opened above, which already carries minOccurs and
                // maxOccurs.
                iWriter.write(">");
                iWriter.write("<xs:complexType>");
                iWriter.write("<xs:choice>");
                iWriter.write("<xs:any processContents=\"lax\"/>");
                iWriter.write("</xs:choice>");

                // The metadata attributes must follow the choice and come before the closing
                // complexType.
                this.appendAttributes(iWriter);

                iWriter.write("</xs:complexType>");
                iWriter.write("</xs:element>");
            }
            else if (this.needxds() || (this._targets != null && this._targets.Length > 0)
                || (this._targetRefs != null && this._targetRefs.Length > 0) || this._CAAComment != null)
            {

                // needxds covers uuid, visibility, access mode and unicity. Target lists and the
                // comment are tested here separately, since they also produce attributes. The raw
                // aggregation field was compared above, so a relationship with no kind set lands
                // here or in the last branch, as Shared would.
                iWriter.write(">");
                iWriter.write("<xs:complexType>");
                iWriter.write("<xs:simpleContent>");
                iWriter.write("<xs:extension base=\"");
                // encodeType may register a restriction with the replica as a side effect.
                iWriter.write(this.encodeType(replica));
                iWriter.write("\">");

                this.appendAttributes(iWriter);

                iWriter.write("</xs:extension>");
                iWriter.write("</xs:simpleContent>");
                iWriter.write("</xs:complexType>");
                iWriter.write("</xs:element>");
            }
            else
                iWriter.write(" type=\"" + this.encodeType(replica) + "\"/>");

            return;
        }

        /// <summary>
        /// Returns the type name to write. With a length set, String, Binary and BinaryRelationship
        /// attributes get a named restricted type: the prefix str, bin or hex followed by the
        /// length, registered with the replica as name;base;length. For length 8 on a Binary
        /// attribute whose XSD type is B, it registers "bin8;B;8" and returns "bin8". Any other
        /// type, or a length of -1, returns the base XSD type unchanged.
        /// </summary>
        private System.String encodeType(Replica replica)
        {
            System.String base_ = this._attributeType.getXsdType();
            if (_length != -1)
            {
                if (_attributeType == AttributeType.String)
                {
                    replica.addTypeRestriction("str" + _length + ";" + base_ + ";" + _length);
                    return "str" + _length;
                }
                else if (_attributeType == AttributeType.Binary)
                {
                    replica.addTypeRestriction("bin" + _length + ";" + base_ + ";" + _length);
                    return "bin" + _length;
                }
                else if (_attributeType == AttributeType.BinaryRelationship)
                {
                    replica.addTypeRestriction("hex" + _length + ";" + base_ + ";" + _length);
                    return "hex" + _length;
                }
            }
            return base_;
        }

        /// <summary>
        /// Each piece of metadata becomes an xs:attribute declared prohibited with a fixed value.
        /// By XSD rules the value then lives only in the schema, and instance documents may not
        /// carry the attribute.
        /// </summary>
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/io/IOException;")]
        private void appendAttributes(java.io.Writer iWriter)
        { // writes xds
            if (this._uuid != null)
            {
                iWriter.write("<xs:attribute name=\"Uuid\" type=\"xds:Uuid\" use=\"prohibited\" fixed=\"" + this._uuid.getUuid() + "\"/>");
            }
            if (_visibility != null)
            {
                iWriter.write("<xs:attribute name=\"Visibility\" type=\"xds:Visibility\" use=\"prohibited\" fixed=\"" + _visibility.ToString() + "\"/>");
            }
            if (_accessMode != null)
                iWriter.write("<xs:attribute name=\"AccessMode\" type=\"xds:AccessMode\" use=\"prohibited\" fixed=\"" + _accessMode.ToString() + "\"/>");

            if (this._isUnique != null)
            {
                // Written only when unicity was set explicitly; the value appears as Yes or No.
                iWriter.write("<xs:attribute name=\"Unique\" type=\"xds:Unique\" use=\"prohibited\" fixed=\"" + (this._isUnique.booleanValue() ? "Yes" : "No") + "\"/>");
            }
            if (this._targets != null && this._targets.Length > 0)
            {
                iWriter.write("<xs:attribute name=\"TargetNames\" type=\"xs:string\" use=\"prohibited\" fixed=\"");
                // Every encoded name is followed by a comma, the last one included: targets A and
                // B give A,B, when encoding leaves them unchanged.
                for (int i = 0; i < this._targets.Length; i++)
                {
                    iWriter.write(Util.encodeName(_targets[i])); // échappement.
                    iWriter.write(',');
                }
                iWriter.write("\"/>");
            }

            if (this._targetRefs != null && this._targetRefs.Length > 0)
            {
                iWriter.write("<xs:attribute name=\"TargetRefs\" type=\"xs:string\" use=\"prohibited\" fixed=\"");
                for (int i = 0; i < this._targetRefs.Length; i++)
                {
                    iWriter.write(Util.encodeName(_targetRefs[i]));
                    iWriter.write(',');
                }
                iWriter.write("\"/>");
            }

            if (this._CAAComment != null)
            {
                // No quote characters are written around the value here; the text after fixed=
                // comes entirely from Util.encodeAttributeValue.
                iWriter.write("<xs:attribute name=\"CAA_Comment\" type=\"xs:string\" use=\"prohibited\" fixed=");
                iWriter.write(Util.encodeAttributeValue(_CAAComment));
                iWriter.write("/>");
            }
        }

        /// <summary>
        /// True if any of uuid, visibility, access mode or unicity is set. An explicit unicity of
        /// false still counts, since only a null _isUnique means unset.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public virtual bool needxds()
        {
            return (this._uuid != null) || (this._visibility != null) || (this._accessMode != null) || (this._isUnique != null);
        }

        /// <summary>
        /// Streams the fields in a fixed order that readObject reads back one to one, so adding or
        /// moving a field needs the same change in both. The encoded name is not written.
        /// Visibility and access mode go as their index, or -1 when null. The aggregation kind goes
        /// as 0 for none, 1 for Composition and 2 for Shared.
        /// </summary>
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/io/IOException;")]
        public virtual void writeObject(ObjectOutputStream stream)
        {
            stream.writeObject(_attributeName);
            stream.writeObject(_attributeType.getXsdType());
            stream.writeByte((_visibility != null) ? Visibility.indexOf(_visibility) : -1);
            stream.writeByte((this._accessMode != null) ? AccessMode.indexOf(_accessMode) : -1);
            if (_aggregationType != null)
                stream.writeByte((_aggregationType == AggregationType.Composition) ? 1 : 2);
            else
                stream.writeByte(0);
            stream.writeBoolean(_isMandatory);
            stream.writeInt(_length);
            stream.writeObject(_uuid != null ? _uuid.getUuid() : null);
            stream.writeObject(this._classDef);
            stream.writeBoolean(_isMultivaluated);
            stream.writeObject(_targets);
            stream.writeObject(_targetRefs);
            // The lock flag is streamed, so a locked definition comes back locked.
            stream.writeBoolean(_lock);
            stream.writeObject(_CAAComment);
            stream.writeObject(_isUnique);
        }

        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/io/IOException;")]
        public virtual void readObject(ObjectInputStream stream)
        {
            _attributeName = StringPool.addString(((System.String)stream.readObject()));
            // Recomputed from the name because writeObject does not stream it.
            _attributeXmlEncodedName = StringPool.addString(Util.encodeName(_attributeName));
            // The type is looked up by its XSD name, so the stream holds the name, not the object.
            _attributeType = AttributeType.getAttributeTypeFromXsd(((System.String)stream.readObject()));

            _visibility = Visibility.getItem(stream.readByte()); // might be null.
            _accessMode = AccessMode.getItem(stream.readByte()); // might be null.

            // Any byte other than 0 and 1 maps to Shared, matching the 2 that writeObject writes.
            int asso = stream.readByte();
            if (asso == 0)
                _aggregationType = null;
            else if (asso == 1)
                _aggregationType = AggregationType.Composition;
            else
                _aggregationType = AggregationType.Shared;

            this._isMandatory = stream.readBoolean();
            this._length = stream.readInt();
            System.String uuid = (System.String)stream.readObject();
            if (uuid != null)
                _uuid = new Uuid(uuid, false);
            else
                _uuid = null;

            this._classDef = (ClassDef)stream.readObject();
            this._isMultivaluated = stream.readBoolean();
            this._targets = (System.String[])stream.readObject();
            this._targetRefs = (System.String[])stream.readObject();
            this._lock = stream.readBoolean();
            this._CAAComment = (System.String)stream.readObject();
            this._isUnique = (java.lang.Boolean)stream.readObject();

            // Target names pass through StringPool.addString again after reading, as in
            // setTargetNames; target refs do not.
            if (this._targets != null)
            {
                for (int i = 0; i < _targets.Length; i++)
                    this._targets[i] = StringPool.addString(_targets[i]);
            }
        }

        [com.ms.vjsharp.cor.JavaFlags(4)]
        public virtual void @lock()
        {
            // This is one-way: nothing in this class clears _lock except readObject, which
            // restores whatever value was streamed.
            _lock = true;
        }

        /// <summary>
        /// Builds a one-line description. Optional parts appear only when set, and the length only
        /// when it is not -1. The aggregation kind and targets appear only for relationships, with
        /// a null kind shown as Shared to match getAggregationType.
        /// </summary>
        public override System.String ToString()
        {
            java.lang.StringBuffer buf = new java.lang.StringBuffer();
            buf.append("AttributeDef");
            buf.append('[');
            buf.append("Name=");
            buf.append(this._attributeName);
            buf.append(", Type=");
            buf.append(this._attributeType.getName());

            if (_visibility != null) buf.append(", Visibility=").append(_visibility);
            if (this._accessMode != null) buf.append(", AccessMode=").append(this._accessMode);
            if (this._CAAComment != null) buf.append(", CAAComment=").append(this._CAAComment);
            buf.append(", Mandatory=").append(this._isMandatory);
            if (this._isUnique != null) buf.append(", Unique=").append(this._isUnique.booleanValue());
            buf.append(", MultiValuated=").append(this._isMultivaluated);
            if (this._length != -1)
                buf.append(", MaxLength=").append(this._length);

            if (this._attributeType == AttributeType.Relationship)
            {
                buf.append(", AggregationType=");
                if (this._aggregationType == null)
                    buf.append(AggregationType.Shared);
                else
                    buf.append(this._aggregationType);

                if (this._targets != null && this._targets.Length > 0)
                {
                    buf.append(", Targets=(");
                    for (int i = 0; i < _targets.Length; i++)
                    {
                        if (i != 0)
                            buf.append(", ");
                        buf.append(_targets[i]);
                    }
                    buf.append(") ");
                }
            }

            if (this._uuid != null)
                buf.append(" , UUID=").append(_uuid);

            buf.append(']');
            return buf.ToString();
        }

        /// <summary>
        /// Compares this attributeDef to an object to check if two object are similar.
        /// </summary>
        /// <param name="obj"> object to compare with.</param>
        /// <returns> <code>true</code> either if they are equals or <code>false</code> otherwise.</returns>
        public virtual bool isEqual(System.Object obj)
        { // Can't be in Object.equals impl since it could be in WS or else and need to know how compare some stuffs like Replica.
            // Type, visibility, access mode and aggregation kind are compared by reference. Target
            // refs and the owning ClassDef are not compared.
            if (obj == this)
                return true;
            if (obj == null || !(obj is AttributeDef))
                return false;

            AttributeDef attribute = (AttributeDef)obj;

            if (this._attributeName == null && attribute._attributeName != null)
                return false;
            if (this._attributeName != null && !StringImpl.equals(this._attributeName, attribute._attributeName))
                return false;
            if (this._attributeType != attribute._attributeType)
                return false;
            if (this._visibility != attribute._visibility)
                return false;
            if (this._accessMode != attribute._accessMode)
                return false;
            if (this.isMandatory() != attribute.isMandatory())
                return false;
            // isUnique folds an unset unicity into false, so unset and explicit false count as
            // equal.
            if (this.isUnique() != attribute.isUnique())
                return false;
            if (this._length != attribute._length)
                return false;
            if (this._CAAComment == null)
            {
                if (attribute._CAAComment != null)
                    return false;
            }
            else if (!StringImpl.equals(this._CAAComment, attribute._CAAComment))
                return false;

            if (this._uuid == null)
            {
                if (attribute._uuid != null)
                    return false;
            }
            else if (attribute._uuid == null || !StringImpl.equals(this._uuid.getUuid(), attribute._uuid.getUuid()))
                return false;

            // The raw field is compared, so a relationship with no kind differs from one set to
            // Shared, although getAggregationType returns Shared for both.
            if (this._aggregationType != attribute._aggregationType)
                return false;
            if (this.isMultiValuated() != attribute.isMultiValuated())
                return false;

            // _target could be null or not.
            if (this._targets == null && attribute._targets != null)
                return false;
            // A null target array and an empty one count as different. Names are compared in
            // order, so the same names in another order differ.
            if (this._targets != null)
            { // rq: targets must be identical (no comparison between null, or size 0 or not.
                if (attribute._targets == null)
                    return false; // y a des choses null...
                if (this._targets.Length != attribute._targets.Length)
                    return false;
                for (int i = 0; i < _targets.Length; i++)
                {
                    if (!StringImpl.equals(_targets[i], attribute._targets[i]))
                        return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Gets the CAAComment of this attribute.
        /// </summary>
        /// <returns>The CAAComment associated with this attribute.</returns>
        public virtual System.String getCAAComment()
        {
            return this._CAAComment;
        }

        /// <summary>
        /// Sets the CAAComment of this attribute.
        /// </summary>
        /// <param name="CAAComment">The CAAComment to associate with this attribute.</param>
        public virtual void setCAAComment(System.String CAAComment)
        {
            // Not guarded by the lock. A non-null comment alone makes marshall use the extended
            // element form.
            this._CAAComment = CAAComment;
        }

        /// <summary>
        /// evaluates if it is unique (or multiple or multi valuated).
        /// </summary>
        public virtual bool isUnique()
        {
            return (_isUnique != null ? _isUnique.booleanValue() : false);
        }

        public virtual void setUnicity(bool bUnique)
        {
            if (this._lock)
                throw new AttributeDefLockException();
            // Stores a boxed value so that false stays distinct from unset, which needxds and
            // appendAttributes rely on.
            this._isUnique = new java.lang.Boolean(bUnique);
        }

        [com.ms.vjsharp.cor.JavaFlags(4227077), com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual System.Object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            // The copy comes from base.MemberwiseClone, which is shallow: the arrays, the uuid
            // object and the owning ClassDef are shared with the original, and the lock flag is
            // copied as it is.
            return base.MemberwiseClone();
        }
    }
}
