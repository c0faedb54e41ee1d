/*
 * Holds the definition of one class in a replica schema: its name, super name, scope names,
 * attribute list, class type, visibility and several yes/no flags. marshall renders it as an XML
 * Schema complexType. Most setters throw ClassDefLockException while _lock is true. writeObject
 * and readObject carry the fields in the same fixed order through the binary stream, so the two
 * must change together. needxds tells a caller whether the emitted schema refers to xds types, and
 * isEqual compares two definitions field by field, handing the attribute comparison to
 * AttributeDefList.
 */
using System;
using System.Runtime.CompilerServices;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.pprgenericws.pprreplica.dsattributes;
using com.quavanex.pprgenericws.pprreplica.exceptions;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.pprgenericws.pprreplica
{
	[JavaInterfaces("1;com/quavanex/catjsystem/binarystream/Streamable;")]
	public class ClassDef : Streamable
	{
		/// <summary>
		/// Trace monitor shared by every instance; the naming constructor writes to it at level 3.
		/// </summary>
		private static CATIMonitor mon = CATMonitorInitializer.getMonitor(typeof(ClassDef));
		private System.String _name;
		private System.String _superName;
		private System.String _superRef;
		/// <summary>
		/// Written into the schema only when the class type is Extension and at least one name is
		/// present.
		/// </summary>
		private System.String[] _scopeNames;
		private AttributeDefList _attributeList;
		private ClassType _classType;
		private Visibility _visibility;
		/// <summary>
		/// These three flags are three-state: null means never set, so marshall omits the matching
		/// attribute and the is... getters report false.
		/// </summary>
		private java.lang.Boolean _isPersistent;
		private java.lang.Boolean _isAbstract;
		private java.lang.Boolean _isExtensible;
		private System.String _CAADerivability;
		private Uuid _uuid;
		/// <summary>
		/// While true, the guarded setters throw ClassDefLockException; the flag travels through
		/// writeObject and readObject.
		/// </summary>
		private bool _lock;
		/// <summary>
		/// Stays -1 until setXsdNumber is called; it is also carried through the stream.
		/// </summary>
		private int _xsdNumber;
		private System.String _CAAComment;
		/// <summary>
		/// This form leaves _attributeList and _classType null; readObject fills both from the
		/// stream.
		/// </summary>
		public ClassDef() {
			_name = "NewClassDef";
			_xsdNumber = -1;
		}
		public ClassDef(System.String className):
				this() {
				// The trace text is only built when level 3 tracing is enabled.
				if (mon.isTracing(3))
					mon.traceText(new java.lang.StringBuffer().append(
							"new ClassDef ").append(className).ToString());
				_name = StringPool.addString(className);
				_classType = ClassType.Class;
				// The list is created with a reference to this definition; marshall and ToString
				// later keep only entries whose getClassDef returns this instance.
				_attributeList = new AttributeDefList(this);
		}
		public virtual System.String getClassName() {
			return _name;
		}
		public virtual void setClassName(System.String className)
				 {
				if (_lock)
					throw new ClassDefLockException();
				if (className == null)
					throw new exceptions.ArgumentNullException();
				_name = StringPool.addString(className);
		}
		public virtual AttributeDefList getAttributes() {
			return _attributeList;
		}
		public virtual ClassType getClassType() {
			return _classType;
		}
		public virtual void setClassType(ClassType classType)
				 {
				if (_lock)
					throw new ClassDefLockException();
				// A null kind is refused here, although readObject can still set null when the
				// stored type byte is 0.
				if (classType == null)
					throw new exceptions.ArgumentNullException();
				_classType = classType;
		}
		public virtual System.String getSuperName() {
			return _superName;
		}
		public virtual void setSuperName(System.String superName)
				 {
				if (_lock)
					throw new ClassDefLockException();
				_superName = StringPool.addString(superName);
		}
		public virtual bool isPersistent() {
			// Example: a fresh definition whose persistency was never set returns false, the same
			// as after setPersistency(false).
			return (_isPersistent != null) ? _isPersistent.booleanValue() : false;
		}
		public virtual void setPersistency(bool value)
				 {
				if (_lock)
					throw new ClassDefLockException();
				_isPersistent = value ? java.lang.Boolean.TRUE : java.lang.Boolean.FALSE;
		}
		public virtual bool isAbstract() {
			return (_isAbstract != null) ? _isAbstract.booleanValue() : false;
		}
		public virtual void setAbstract(bool value)
				 {
				if (_lock)
					throw new ClassDefLockException();
				_isAbstract = value ? java.lang.Boolean.TRUE : java.lang.Boolean.FALSE;
		}
		public virtual Visibility getSoftwareVisibility() {
			return _visibility;
		}
		public virtual void setSoftwareVisibility(Visibility visibility)
				 {
				if (_lock)
					throw new ClassDefLockException();
				_visibility = visibility;
		}
		public virtual bool isExtensible() {
			return (_isExtensible != null) ? _isExtensible.booleanValue() : false;
		}
		public virtual void setExtensibility(bool value)
				 {
				if (_lock)
					throw new ClassDefLockException();
				_isExtensible = value ? java.lang.Boolean.TRUE : java.lang.Boolean.FALSE;
		}
		public virtual System.String getCAADerivability() {
			return _CAADerivability;
		}
		public virtual void setCAADerivability(System.String CAADerivability)
				 {
				if (_lock)
					throw new ClassDefLockException();
				_CAADerivability = CAADerivability;
		}
		public virtual System.String[] getScopeNames() {
			return _scopeNames;
		}
		public virtual void setScopeNames(System.String[] scopeNames)
				 {
				if (_lock)
					throw new ClassDefLockException();
				_scopeNames = scopeNames;
		}
		public virtual void setUuid(System.String uuid)
				 {
				if (_lock)
					throw new ClassDefLockException();
				// The stream path rebuilds the Uuid with false as the second argument, while this
				// setter passes true.
				_uuid = new Uuid(uuid, true);
		}
		public virtual System.String getUuid() {
			return (_uuid != null) ? _uuid.getUuid() : null;
		}
		[JavaThrownExceptions("1;java/io/IOException;")]
		[JavaFlags(4)]
		public virtual void marshall(java.io.Writer iWriter, Replica replica)
				 {
				// With a super name such as "Base", the output nests complexType, complexContent,
				// extension base="Base", then sequence; without one, the sequence sits directly in
				// the complexType.
				iWriter.write(new java.lang.StringBuffer().append(
						"<xs:complexType name=\"").append(Util.encodeName(_name)).append('\"').ToString());
				if (_isAbstract != null)
						iWriter.write(new java.lang.StringBuffer().append(" abstract=\"").append(
								_isAbstract).append('\"').ToString());
				// mixed="true" is emitted unconditionally, whether or not abstract was written.
				iWriter.write(" mixed=\"true\">");
				if (_superName != null) {
						iWriter.write("<xs:complexContent>");
						iWriter.write(new java.lang.StringBuffer().append(
								"<xs:extension base=\"").append(Util.encodeName(_superName)).append(
								"\">").ToString());
				}
				iWriter.write("<xs:sequence>");
				// The meta element is named after the class plus "Meta", e.g. "Part" gives
				// "PartMeta", and is optional through minOccurs="0".
				iWriter.write(new java.lang.StringBuffer().append(
						"<xs:element name=\"").append(Util.encodeName(
						new java.lang.StringBuffer().append(_name).append("Meta").ToString())).append(
						"\" minOccurs=\"0\">").ToString());
				iWriter.write("<xs:complexType mixed=\"true\">");
				iWriter.write("<xs:complexContent>");
				iWriter.write("<xs:extension base=\"xs:anyType\">");
				// Each meta attribute is prohibited with a fixed value, and appears only when its
				// field is set.
				if (_uuid != null)
						iWriter.write(new java.lang.StringBuffer().append(
								"<xs:attribute name=\"Uuid\" type=\"xds:Uuid\" use=\"prohibited\" fixed=\"").append(
								_uuid.getUuid()).append("\"/>").ToString());
				if (_visibility != null)
						iWriter.write(new java.lang.StringBuffer().append(
								"<xs:attribute name=\"Visibility\" type=\"xds:Visibility\" use=\"prohibited\" fixed=\"").append(
								_visibility).append("\"/>").ToString());
				// The Boolean is written as "Yes" or "No" rather than true or false.
				if (_isPersistent != null)
						iWriter.write(new java.lang.StringBuffer().append(
								"<xs:attribute name=\"Persistent\" type=\"xds:Persistent\" use=\"prohibited\" fixed=\"").append(
								(!_isPersistent.booleanValue()) ? "No" : "Yes").append("\"/>").ToString());
				if (_CAADerivability != null)
						iWriter.write(new java.lang.StringBuffer().append(
								"<xs:attribute name=\"CAA_Derivable\" type=\"xds:CAA_Derivable\" use=\"prohibited\" fixed=\"").append(
								_CAADerivability).append("\"/>").ToString());
				// No quote characters are written around the value here; the text from
				// Util.encodeAttributeValue is appended as is.
				if (_CAAComment != null)
						iWriter.write(new java.lang.StringBuffer().append(
								"<xs:attribute name=\"CAA_Comment\" type=\"xs:string\" use=\"prohibited\" fixed=").append(
								Util.encodeAttributeValue(_CAAComment)).append("/>").ToString());
				if (_isExtensible != null)
						iWriter.write(new java.lang.StringBuffer().append(
								"<xs:attribute name=\"Extensible\" type=\"xds:Extensible\" use=\"prohibited\" fixed=\"").append(
								(!_isExtensible.booleanValue()) ? "No" : "Yes").append("\"/>").ToString());
				// Each scope name is followed by a comma, so {"A","B"} produces fixed="A,B,".
				if (_classType == ClassType.Extension && _scopeNames != null && _scopeNames.Length > 0)
					{
						iWriter.write(
								"<xs:attribute name=\"ScopeNames\" type=\"xs:string\" use=\"prohibited\" fixed=\"");
						for (int i = 0; i < _scopeNames.Length; i++)
								iWriter.write(new java.lang.StringBuffer().append(Util.encodeName(_scopeNames[i])).append(',').ToString());
						iWriter.write("\"/>");
				}
				iWriter.write("</xs:extension>");
				iWriter.write("</xs:complexContent>");
				iWriter.write("</xs:complexType>");
				iWriter.write("</xs:element>");
				// Entries whose getClassDef is a different ClassDef are skipped, so only
				// attributes owned by this definition are emitted.
				for (int i = 0;i < _attributeList.getCount(); i++) {
						AttributeDef attributeDef = _attributeList.getItem(i);
						if (attributeDef.getClassDef() == this)
								attributeDef.marshall(iWriter, replica);
				}
				iWriter.write("</xs:sequence>");
				// Only classes without a super name declare id, idString, idBinary and state.
				// Otherwise the extension and complexContent opened before the sequence are closed
				// instead.
				if (_superName == null) {
						iWriter.write(
								"<xs:attribute name=\"id\" type=\"xs:ID\" use=\"optional\" form=\"unqualified\"/>");
						iWriter.write(
								"<xs:attribute name=\"idString\" type=\"xs:string\" use=\"optional\" form=\"unqualified\"/>");
						iWriter.write(
								"<xs:attribute name=\"idBinary\" type=\"xs:base64Binary\" use=\"optional\" form=\"unqualified\"/>");
						iWriter.write(
								"<xs:attribute name=\"state\" type=\"xs:int\" use=\"optional\" form=\"unqualified\"/>");
				}
				else {
						iWriter.write("</xs:extension>");
						iWriter.write("</xs:complexContent>");
				}
				iWriter.write("</xs:complexType>");
		}
		[JavaFlags(4)]
		public virtual bool needxds() {
			// These five fields are exactly the ones whose meta attributes use xds: types.
			// CAA_Comment and ScopeNames use xs:string and do not count.
			if ((_uuid != null) || (_visibility != null)
					|| (_isPersistent != null)
					|| (_CAADerivability != null)
					|| (_isExtensible != null))
				return true;
			// Example: with no class-level xds attributes, one attribute needing xds is enough to
			// return true.
			for (int i = 0;i < _attributeList.getCount(); i++) {
				AttributeDef attributeDef = _attributeList.getItem(i);
				if (attributeDef.needxds())
					return true;
			}
			return false;
		}
		[JavaThrownExceptions("1;java/io/IOException;")]
		public virtual void writeObject(ObjectOutputStream stream)
				 {
				// The order of writes must match the order of reads in readObject exactly, or
				// every later field is read into the wrong slot.
				stream.writeObject(_name);
				stream.writeObject(_superName);
				stream.writeObject(_scopeNames);
				stream.writeObject(_attributeList);
				stream.writeObject(_isPersistent);
				stream.writeObject(_isAbstract);
				stream.writeObject(_isExtensible);
				stream.writeObject(_CAADerivability);
				stream.writeObject((_uuid != null) ? _uuid.getUuid() : null);
				// Visibility is stored as its index, or -1 when unset.
				stream.writeByte(
					(_visibility != null) ? Visibility.indexOf(_visibility) : -1);
				// The class type is encoded as 0 for null, 1 for Class and 2 for any other kind.
				stream.writeByte(
					(_classType != null)
						? ((_classType != ClassType.Class) ? 2 : 1)
						: 0);
				stream.writeBoolean(_lock);
				stream.writeInt(_xsdNumber);
				stream.writeObject(_CAAComment);
		}
		[JavaThrownExceptions("1;java/io/IOException;")]
		public virtual void readObject(ObjectInputStream stream)
				 {
				// Reads back the fields in the order writeObject stored them.
				_name = StringPool.addString(((System.String)stream.readObject()));
				_superName = StringPool.addString(((System.String)stream.readObject()));
				_scopeNames = ((System.String[])stream.readObject());
				_attributeList = ((AttributeDefList)stream.readObject());
				_isPersistent = ((java.lang.Boolean)stream.readObject());
				_isAbstract = ((java.lang.Boolean)stream.readObject());
				_isExtensible = ((java.lang.Boolean)stream.readObject());
				_CAADerivability = ((System.String)stream.readObject());
				System.String tempUuid = ((System.String)stream.readObject());
				_uuid = (tempUuid != null) ? new Uuid(tempUuid, false) : null;
				_visibility = Visibility.getItem(stream.readByte());
				int type = stream.readByte();
				// Decodes the type byte: 0 gives null, 1 gives Class, and any other value gives
				// Extension.
				_classType =
					(type != 0) ? ((type != 1) ? ClassType.Extension : ClassType.Class) : null;
				_lock = stream.readBoolean();
				_xsdNumber = stream.readInt();
				_CAAComment = ((System.String)stream.readObject());
		}
		[JavaFlags(0)]
		public virtual void @lock() {
		}
		[JavaFlags(0)]
		public virtual void setXsdNumber(int number) {
			_xsdNumber = number;
		}
		[JavaFlags(0)]
		public virtual int getXsdNumber() {
			return _xsdNumber;
		}
		/// <summary>
		/// The three flags are printed through their getters, so unset flags show false. Only
		/// attributes owned by this definition are appended.
		/// </summary>
		public override System.String ToString() {
			java.lang.StringBuffer sb = new java.lang.StringBuffer();
			sb.append("ClassDef Name=");
			sb.append(_name);
			sb.append(", Type=");
			sb.append(_classType);
			if (_superName != null) {
				sb.append(", SuperName=");
				sb.append(_superName);
			}
			if (_scopeNames != null && _scopeNames.Length > 0) {
				sb.append(", ScopeNames=(");
				for (int i = 0; i < _scopeNames.Length; i++){
					if (i != 0)
						sb.append(", ");
					sb.append(_scopeNames[i]);
				}
				sb.append(")");
			}
			sb.append(", Persistent=").append(isPersistent());
			sb.append(", Abstract=").append(isAbstract());
			sb.append(", Extensible=").append(isExtensible());
			if (_visibility != null)
				sb.append(", Visibility=").append(_visibility);
			if (_CAADerivability != null)
				sb.append(", CAADerivability=").append(getCAADerivability());
			if (_uuid != null)
				sb.append(", UUID=").append(_uuid.getUuid());
			if (_CAAComment != null)
				sb.append(", CAAComment=").append(getCAAComment());
			for (int i = 0;i < _attributeList.getCount(); i++) {
				AttributeDef attributeDef = _attributeList.getItem(i);
				if (attributeDef.getClassDef() == this) {
					sb.append(", ");
					sb.append(_attributeList.getItem(i));
				}
			}
			return sb.ToString();
		}
		/// <summary>
		/// Compares names, scope names, attributes, kind, visibility, flags, derivability, uuid
		/// text and comment. _superRef, _lock and _xsdNumber are not compared, and flags go through
		/// the getters, so an unset flag equals false.
		/// </summary>
		public virtual bool isEqual(System.Object obj) {
			if (obj == this)
				return true;
			if (obj == null || !(obj is ClassDef))
				return false;
			ClassDef castObj = (ClassDef)obj;
			if (_name == null && castObj._name != null)
				return false;
			if (_name != null && !StringImpl.equals(_name, castObj._name))
				return false;
			if (_superName == null && castObj._superName != null)
				return false;
			if (_superName != null && !StringImpl.equals(_superName, castObj._superName))
				return false;
			if (_scopeNames == null && castObj._scopeNames != null)
				return false;
			if (_scopeNames != null) {
				if (castObj._scopeNames == null)
					return false;
				if (_scopeNames.Length != castObj._scopeNames.Length)
					return false;
				for (int i = 0; i < _scopeNames.Length; i++)
					if (!StringImpl.equals(_scopeNames[i], castObj._scopeNames[i]))
						return false;
			}
			if (!_attributeList.isEqual(castObj._attributeList))
				return false;
			// Reference comparison works for kinds and visibility because both are shared static
			// instances.
			if (_classType != castObj._classType)
				return false;
			if (_visibility != castObj._visibility)
				return false;
			if (isAbstract() != castObj.isAbstract())
				return false;
			if (isExtensible() != castObj.isExtensible())
				return false;
			if (isPersistent() != castObj.isPersistent())
				return false;
			if (_CAADerivability == null) {
				if (castObj._CAADerivability != null)
					return false;
			}
			else if (!StringImpl.equals(_CAADerivability, castObj._CAADerivability))
				return false;
			if (_uuid == null) {
				if (castObj._uuid != null)
					return false;
			}
			else if (castObj._uuid == null || !StringImpl.equals(_uuid.getUuid(), castObj._uuid.getUuid()))
				return false;
			if (_CAAComment == null) {
				if (castObj._CAAComment != null)
					return false;
			}
			else if (!StringImpl.equals(_CAAComment, castObj._CAAComment))
				return false;
			return true;
		}
		public virtual System.String getCAAComment() {
			return _CAAComment;
		}
		public virtual void setCAAComment(System.String CAAComment) {
			_CAAComment = CAAComment;
		}
		public virtual System.String getSuperRef() {
			return _superRef;
		}
		public virtual void setSuperRef(System.String superRef) {
			_superRef = superRef;
		}
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual System.Object MemberwiseClone() {
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
