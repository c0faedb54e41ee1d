/*
 * Root of the whole data tree: owns a ModelSet that points back to it and serializes everything as
 * XML data, as an XSD schema or as a binary stream. Before data marshalling, it computes which
 * instances are targets of shared relationships, so that Model.marshall can write id attributes;
 * it clears that table afterwards. Schema generation keeps a temporary list of type restrictions
 * that exists only while appendSchema runs. Binary loading calls addBehavior to re-register
 * listeners. The static feature flags and schema location are shared by every replica.
 */
using System;
using java.io;
using java.net;
using java.util;
using com.quavanex.catjsystem;
using com.quavanex.pprgenericws.pprreplica.exceptions;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjsystem.catjsyxmlparser;
namespace com.quavanex.pprgenericws.pprreplica
{
/// 
/// <summary><para>
/// This class is the model root container. Any data managed by replica are
/// under this class. This class behave as :
/// <ul>
/// <li>As a <see cref="ModelSet"/> container</li>
/// <li>As the XML schema generated</li>
/// <li>As the persistency manager.</li>
/// </ul>
/// </para>
/// </summary>
/// <seealso cref="ModelSet"/>
	public class Replica : ReplicaParser, com.quavanex.catjsystem.binarystream.Streamable
	{
public Replica()
		{
			// The model set receives this replica as a back reference, and ModelSet.add and append
			// pass it on to each model.
			_modelSet = new ModelSet(this);
			// The name becomes the root element name in XML and the schema id.
			_name = "NewReplica";
		}

/// 
/// <summary><para>
/// 
/// </para>
/// </summary>
/// <param name="replicaName">String</param>
public Replica(String replicaName)
		{
			     _modelSet = new ModelSet(this);
			     _name = replicaName;
		}

public override String getName()
		{
			return _name;
		}

public override void setName(String replicaName)
		{
			_name = replicaName;
		}

public override ModelSet getModels()
		{
			return _modelSet;
		}

/// 
/// <summary><para>
/// This method transforms the Replica in the corresponding XML string.
/// </para>
/// </summary>
/// <returns>String</returns>
public virtual String getXml(bool bSchema)
		{
			// The XML declaration is included by default.
			return getXml(bSchema, true);
		}

public virtual String getXml(bool bSchema, bool bFirstline)
		{
			java.io.StringWriter lswXml = new java.io.StringWriter();

			// Output passes through HttpSoapXmlFormatter into the string buffer. On an
			// IOException, the stack trace is printed and the text written up to that point is
			// returned.
			java.io.Writer lwStreamOut = new com.quavanex.catjsystem.catjsyhttp.HttpSoapXmlFormatter(lswXml);

			try
			{
				marshall(lwStreamOut, bSchema, bFirstline);
			}
			catch (java.io.IOException ioEx)
			{
				ioEx.printStackTrace();
			}
			return lswXml.ToString();
		}
/// 
/// <summary><para>
/// This method marshalls Replica's data as XML. This method is the main
/// service used to serialize a Replica. When the boolean parameter is true,
/// the XML schema is marshalled otherwise the data are marshalled.
/// </para>
/// </summary>
/// <seealso cref="Instance"/>
/// <seealso cref="InstanceSet"/>
/// <seealso cref="Model"/>
/// <param name="iWriter">java.io.Writer</param>
/// <param name="bSchema">boolean</param>
	/// <exception cref="java.io.IOException"></exception>
public virtual void marshall(Writer iWriter, bool bSchema, bool bFirstline)
		{
			marshall(iWriter, bSchema, bFirstline, null);
		}

/// 
/// <summary><para>
/// 
/// </para>
/// </summary>
/// <param name="iWriter">Writer</param>
/// <param name="bSchema">boolean</param>
/// <param name="registry">NamespaceRegistry</param>
	/// <exception cref="java.io.IOException"></exception>
public virtual void marshall(Writer iWriter, bool bSchema, bool bFirstline,
			NamespaceRegistry registry)
		{
			// The table is rebuilt so that reference ids match the current instances. It is set to
			// null again at the end, so getReferenceID returns null outside marshalling.
			pointedInstances = null;
			getPointedInstances();
			if (bFirstline)
				iWriter.write("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
			iWriter.write('<');
			iWriter.write(Util.encodeName(_name));

			// In schema mode the root element holds the expanded XSD, followed by the data. A
			// default namespace is added only when a registry is given; the registry is not
			// otherwise used.
			if (bSchema)
			{
				if (registry != null)
				{
					iWriter.write(" xmlns=\"");
					iWriter.write(NSPPRREPLICA);
					iWriter.write("\"");
				}
				iWriter.write(">");
				appendSchema(iWriter, true);
			}
			else
			{
				// In data mode the root declares the replica namespace, the xds prefix, the XML
				// Schema instance namespace, and schemaLocation pairs. A replica named Shop points
				// at Shop.xsd and DSATTRIBUTE.xsd.
				iWriter.write(" xmlns=\"");
				iWriter.write(NSPPRREPLICA);
				iWriter.write("\" xmlns:xds=\"");
				iWriter.write(DSATTRIBUTES);
				iWriter.write("\" xmlns:xsi=\"");
				iWriter.write("http://www.w3.org/2001/XMLSchema-instance" );
				iWriter.write("\" xsi:schemaLocation=\"");
				iWriter.write(NSPPRREPLICA);
				iWriter.write(' ');
				iWriter.write(Util.encodeName(_name));
				iWriter.write(".xsd ");
				iWriter.write(DSATTRIBUTES);
				iWriter.write(" DSATTRIBUTE.xsd \">");
			}
			// In both modes each model then writes its instances, in model-set order.
			for (int i = 0; i < _modelSet.getCount(); i ++)
			{
				Model lModel = _modelSet.getItem(i);
				lModel.marshall(iWriter);
			}

			iWriter.write("</");
			iWriter.write(Util.encodeName(_name) + ">");
			pointedInstances = null;
		}

/// 
/// <summary><para>
/// This method generates the XSD corresponding to the current Replica. The
/// result is returned in a String, basically an XML string.
/// </para>
/// </summary>
/// <returns>String</returns>
public virtual String getXsd()
		{
			java.io.StringWriter lswXsd = new java.io.StringWriter();
			java.io.Writer lwStreamOut = new com.quavanex.catjsystem.catjsyhttp.HttpSoapXmlFormatter(lswXsd);

			try
			{
			   // The declaration is written directly to the StringWriter rather than through the
			   // formatter. The schema is not expanded, so class definitions from included XSD
			   // files are referenced by xs:include instead of being repeated.
			   lswXsd.write("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n");
				appendSchema(lwStreamOut, false);
			}
			catch (java.io.IOException ioEx)
			{
				ioEx.printStackTrace();
			}
			return lswXsd.ToString();
		}
/// 
/// <summary><para>
/// sets schemaLocation uri for import 
/// </para>
/// </summary>
public static void setSchemaLocation(String schemaLocation)
		{
			// The location is static, so setting it affects every replica.
			_schemaLocation = schemaLocation;
		}

/// 
/// <summary><para>
/// returns schemaLocation for import 
/// </para>
/// </summary>
/// <returns>String</returns>
public override String getSchemaLocation()
		{
			return _schemaLocation;
		}

/// 
/// <summary><para>
/// This method reads the input binary data.
/// </para>
/// </summary>
/// <param name="input">sbyte[]</param>
/// <returns>Replica</returns>
public static Replica getReplicaFromBinary(sbyte[] input,
			bool bpack)
		{
			try
			{
				// readObject restores only fields, so addBehavior re-registers the listeners
				// before the replica is returned. On an IOException, the trace is printed and null
				// is returned.
				ByteArrayInputStream bis = new ByteArrayInputStream(input);
				com.quavanex.catjsystem.binarystream.ObjectInputStream ois = new com.quavanex.catjsystem.binarystream.ObjectInputStream(bis, bpack);
				Replica rep = (Replica) ois.readObject();
				ois.finish();
				rep.addBehavior();
				return rep;
			}
			catch (java.io.IOException e)
			{
				e.printStackTrace();
			}
			return null;
		}

/// 
/// <summary><para>
/// This method returns the binary form of the given Replica.
/// </para>
/// </summary>
/// <returns>sbyte[]</returns>
/// <param name="replica">Replica</param>
public static sbyte[] getBinaryFromReplica(Replica replica,
			bool bpack)
		{
			try
			{
				ByteArrayOutputStream bos = new ByteArrayOutputStream();
				// The replica and everything it references are written through each Streamable's
				// writeObject. On an IOException, the trace is printed and null is returned.
				com.quavanex.catjsystem.binarystream.ObjectOutputStream oos = new com.quavanex.catjsystem.binarystream.ObjectOutputStream(bos, bpack);
				oos.writeObject(replica);
				oos.finish();
				return bos.toByteArray();
			}
			catch (java.io.IOException e)
			{
				e.printStackTrace();
			}
			return null;
		}

/// 
/// <summary><para>
/// Sets parser feature.Known values are 'FastParser', 'XsdCache',
/// 'ValidateXml' see PPRReplica's doc. See also XmlParser.
/// </para>
/// </summary>
/// <param name="featureName">String</param>
/// <param name="b">boolean</param>
public static void setFeature(String featureName, bool b)
		{
			// The name is matched against the three constants. A flag is traced and changed only
			// when its value actually differs, and an unknown name only produces a trace.
			if (featureName.Equals(FASTPARSER))
			{
				if (bFastParser != b)
				{
					if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
						mon.traceText((
							b
								? "Activating"
								: "Deactivating") + " light xml parsing");
					bFastParser = b;
				}
			}
			else if (featureName.Equals(XSDCACHE))
			{
				if (bXsdCache != b)
				{
					if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
						mon.traceText((
							b
								? "Activating"
								: "Deactivating") + " xml caching");
					bXsdCache = b;
				}
			}
			else if (featureName.Equals(VALIDATEXML))
			{
				if (bValidateXml != b)
				{
					if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
						mon.traceText((
							b
								? "Activating"
								: "Deactivating") + " xml validating");
					bValidateXml = b;
				}
			}
			else
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceText("Unknown feature " + featureName);
		}

/// 
/// <summary><para>
/// 
/// </para>
/// </summary>
/// <param name="stream">ObjectOutputStream</param>
	/// <exception cref="java.io.IOException"></exception>
public override void writeObject(com.quavanex.catjsystem.binarystream.ObjectOutputStream stream)
		{
			// Base parser state is written first, then the name, the model set and the runtime
			// view file; readObject reads them in the same order.
			base.writeObject(stream);
			stream.writeObject(_name);
			stream.writeObject(_modelSet);
			stream.writeObject(_runtimeViewXsd);
		}

/// 
/// <summary><para>
/// 
/// </para>
/// </summary>
/// <param name="stream">ObjectInputStream</param>
	/// <exception cref="java.io.IOException"></exception>
public override void readObject(com.quavanex.catjsystem.binarystream.ObjectInputStream stream)
		{
			base.readObject(stream);
			_name = (String) stream.readObject();
			_modelSet = (ModelSet) stream.readObject();
			_runtimeViewXsd = (String) stream.readObject();
		}

/// <summary>
/// Delegates to every model, re-attaching listeners after a binary load.
/// </summary>
public virtual void addBehavior()
		{
			_modelSet.addBehavior();
		}

private void getPointedInstances()
		{
			// This becomes true when any class definition has a shared relationship attribute. If
			// none does, the method returns early and pointedInstances stays null, so no ids are
			// written.
			bool lfind = false;
			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				AttributeDefList llAttrs =
					this._modelSet.getItem(i).getClassDef().getAttributes();
				for (int j = 0; j < llAttrs.getCount(); j++)
				{
					AttributeDef llAttr = llAttrs.getItem(j);
					AttributeType llType = llAttr.getAttributeType();
					if (llType == AttributeType.Relationship
						&& llAttr.getAggregationType()
							== AggregationType.Shared)
					{
						lfind = true;
						break;
					}
				}
			}

			if (!lfind)
				return;

			// This pass numbers every instance of every model, in model order, as i0, i1 and so
			// on. It also collects each shared-relationship target once. For example, model A with
			// two instances and model B with one gives i0, i1 and i2; if only B's instance is
			// pointed at, only it receives the id i2.
			java.util.Hashtable lIdInsMap = new java.util.Hashtable();
			java.util.Vector llPointedInstances = new java.util.Vector();
			int llInstanceCompt = 0;

			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				Model llModel = _modelSet.getItem(i);
				InstanceSet llInstanceSet = llModel.getInstances();
				for (int j = 0; j < llInstanceSet.getCount(); j++)
				{
					Instance llInstance = llInstanceSet.getItem(j);
					String ltmp = "i" + llInstanceCompt;
					lIdInsMap.put(llInstance, ltmp);
					llInstanceCompt++;
					ClassDef llClassDef = llInstance.getClassDef();
					AttributeDefList llAttrs = llClassDef.getAttributes();
					for (int k = 0; k < llAttrs.getCount(); k++)
					{
						// Unvalued attributes are skipped, and the attribute index k also indexes
						// the instance's values.
						if (!llInstance.isValuated(k))
						{
							continue;
						}
						AttributeDef llAttr = llAttrs.getItem(k);
						AttributeType llType = llAttr.getAttributeType();
						if (llType == AttributeType.Relationship)
						{
							if (llAttr.getAggregationType()
								== AggregationType.Shared)
							{
								if (llAttr.isMultiValuated())
								{
									// A multi-valued relationship holds an Instance array; a
									// single-valued one holds one Instance.
									Instance[] llPointedArray =
										(Instance[]) llInstance.getValue(k);
									for (int l = 0; l < llPointedArray.Length; l++)
										if (!llPointedInstances
											.contains(llPointedArray[l]))
											llPointedInstances.addElement(
												llPointedArray[l]);
								}
								else
								{
									Instance llPointed =
										(Instance) llInstance.getValue(k);
									if (!llPointedInstances
										.contains(llPointed))
										llPointedInstances.addElement(
											llPointed);
								}
							}
						}
					}
				}
			}
			Enumeration eps = llPointedInstances.elements();
			// The table is created only when at least one target exists.
			if (eps.hasMoreElements() && (pointedInstances == null))
				pointedInstances = new java.util.Hashtable();
			while (eps.hasMoreElements())
			{
				Instance ins = (Instance) eps.nextElement();
				// Each target is mapped to the counter-based id it received in the pass above.
				pointedInstances.put(ins, lIdInsMap.get(ins));
			}
		}

public virtual String getReferenceID(Instance ins)
		{
			// This returns null outside marshalling and for instances that no shared relationship
			// points to.
			return (
				(pointedInstances == null)
					? null
					: ((String) pointedInstances.get(ins)));
		}

	/// <exception cref="java.io.IOException"></exception>
private void appendSchema(Writer iWriter, bool bExpand)
		{
			// addTypeRestriction calls contains on this vector, so it can only be used while
			// appendSchema runs; the vector is set to null again at the end.
			typeRestriction = new Vector();
			iWriter.write(
				"<xs:schema id=\""
					+ Util.encodeName(_name)
					+ "\" xmlns=\""
					+ Replica.NSPPRREPLICA);
			iWriter.write(
				"\" targetNamespace=\""
					+ Replica.NSPPRREPLICA);

			iWriter.write(
				"\" xmlns:xs=\"" + "http://www.w3.org/2001/XMLSchema" + '"');

			// The xds namespace and the DSATTRIBUTE.xsd import are added only when some class
			// definition needs them.
			bool lNeedXds = needxds();
			if (lNeedXds)
			{
				iWriter.write(
					" xmlns:xds=\"" + Replica.DSATTRIBUTES + '"');
			}

			iWriter.write(
				" attributeFormDefault=\"qualified\" elementFormDefault=\"qualified\">");

			iWriter.write("<xs:annotation>");
			iWriter.write("<xs:appinfo>");
			iWriter.write("<genApp>PPRReplica</genApp>");
			iWriter.write("<version>1.0</version>");
			iWriter.write("<genDate>");
			// The generation date is the current time, so two calls produce different schemas.
			iWriter.write(
				AttributeType.Date.getStringFromObject(
					new java.util.Date()));
			iWriter.write("</genDate>");
			iWriter.write("</xs:appinfo>");
			iWriter.write("</xs:annotation>");

			if (lNeedXds)
			{
				iWriter.write("<xs:import namespace=\"");
				iWriter.write(Replica.DSATTRIBUTES);
				iWriter.write("\" schemaLocation=\"DSATTRIBUTE.xsd\"/>");
			}

			// When not expanding, each _xmls entry that has a file becomes an xs:include; entries
			// without a file are skipped.
			if(!bExpand) {
                for (int i=0; i< this._xmls.Length; ++i) {
                    if (this._xmls[i].getFile()==null) {
                        continue;
                    }
					iWriter.write("<xs:include schemaLocation=\"");
					iWriter.write(this._xmls[i].getFile());
					iWriter.write("\"/>");
                }
			}
			// The root element allows any number of class elements in any order, one choice per
			// model.
			iWriter.write("<xs:element name=\"" + Util.encodeName(_name) + "\">");
			iWriter.write("<xs:complexType>");
			iWriter.write("<xs:choice maxOccurs=\"unbounded\">");
			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				ClassDef lClassDef = _modelSet.getItem(i).getClassDef();
				String lname = Util.encodeName(lClassDef.getClassName());

				iWriter.write("<xs:element name=\"");
				iWriter.write(lname);
				iWriter.write("\" type=\"");
				iWriter.write(lname);
				iWriter.write("\"/>");
			}
			iWriter.write("</xs:choice>");
			iWriter.write("</xs:complexType>");
			iWriter.write("</xs:element>");

			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				ClassDef lClassDef = _modelSet.getItem(i).getClassDef();
				// Class definitions that come from an included file are skipped when not
				// expanding, since the include already provides them.
				if (!bExpand && isImportedClassDef(lClassDef))
				{
					continue;
				}
				lClassDef.marshall(iWriter, this);
			}

			Enumeration lEnum = AttributeType.getAttributeTypes();

			while (lEnum.hasMoreElements())
			{
				AttributeType llType = (AttributeType) lEnum.nextElement();
				// Types with the xs: prefix are built-in. Every other type gets a complexType
				// whose fixed MapAttributeType attribute names the type's class.
				if (llType.getXsdType().StartsWith("xs:"))
				{
					continue;
				}
				// Types already defined by imported files are skipped when not expanding.
				if (!bExpand && _importedGlobalNames.containsKey(llType.getXsdType())) {
					continue;
				}

				iWriter.write("<xs:complexType name=\"");
				iWriter.write(llType.getXsdType());
				iWriter.write("\">");
				iWriter.write("<xs:simpleContent>");

				iWriter.write("<xs:extension base=\"xs:string\">");
				iWriter.write(
					"<xs:attribute name=\"MapAttributeType\" type=\"xs:string\" use=\"prohibited\" fixed=\"");
				iWriter.write(java.lang.Class.FromType(llType.GetType()).getName());
				iWriter.write("\"/>");
				iWriter.write("</xs:extension>");

				iWriter.write("</xs:simpleContent>");
				iWriter.write("</xs:complexType>");

			}
			lEnum = typeRestriction.elements();
			while (lEnum.hasMoreElements())
			{
				String llType = (String) lEnum.nextElement();

				// Each entry has the form name;base;maxLength. For example, Name20;xs:string;20
				// produces simpleType Name20, restricting xs:string to maxLength 20.
				java.util.StringTokenizer llST =
					new java.util.StringTokenizer(llType, ";");
				String lname = llST.nextToken();
				String lbase = llST.nextToken();
				String lmaxLength = llST.nextToken();
				iWriter.write("<xs:simpleType name=\"");
				iWriter.write(lname);
				iWriter.write("\">");
				iWriter.write("<xs:restriction base=\"");
				iWriter.write(lbase);
				iWriter.write("\">");
				iWriter.write("<xs:maxLength value=\"");
				iWriter.write(lmaxLength);
				iWriter.write("\"/>");
				iWriter.write("</xs:restriction>");
				iWriter.write("</xs:simpleType>");
			}
			iWriter.write("</xs:schema>");
			typeRestriction = null;
		}

public virtual bool needxds()
		{
			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				ClassDef lClassDef = _modelSet.getItem(i).getClassDef();
				if (lClassDef.needxds())
					return true;
			}
			return false;
		}

public virtual void addTypeRestriction(String s)
		{
			// Duplicate strings are ignored, so each restriction is written once.
			if (!typeRestriction.contains(s))
				typeRestriction.addElement(s);
		}

/// <summary>
/// This returns true only when the class definition's xsd number indexes an _xmls entry that has a
/// file. An empty list, a negative or out-of-range number, or a missing file gives false.
/// </summary>
public virtual bool isImportedClassDef(ClassDef cls) {
	if (this._xmls.Length==0)
		return false;
	int lXsdNumber=cls.getXsdNumber();
	if ((lXsdNumber<0) || (lXsdNumber>=this._xmls.Length))
		return false;
	if (this._xmls[lXsdNumber].getFile()==null)
		return false;
	return true;
   }

public override String ToString()
		{
			java.lang.StringBuffer lsb = new java.lang.StringBuffer();
			lsb.append("Replica Name=");
			lsb.append(_name);
			lsb.append(" (");
			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				if (i != 0)
					lsb.append(", ");
				lsb.append(_modelSet.getItem(i));
			}
			lsb.append(')');
			return lsb.ToString();
		}

public virtual bool isEqual(Object obj)
		{
			if (obj == this)
				return true;
			if (obj == null || !(obj is Replica)) return false;

			Replica robj = (Replica) obj;
			// Names and model sets are compared; the runtime view file and parser state are not.
			if (!_name.Equals(robj._name))
				return false;
			if (_modelSet == null)
				return robj._modelSet == null;
			return _modelSet.isEqual(robj._modelSet);
		}

/// 
/// <summary><para>
/// Return the class definition with the give uuid
/// </para>
/// </summary>
/// <returns>ClassDef</returns>
/// <param name="uuid">String</param>
public virtual ClassDef getClassDef(String uuid)
		{
			// This is a linear scan in model order, returning the first match or null.
			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				ClassDef lClassDef = _modelSet.getItem(i).getClassDef();
				if (lClassDef.getUuid().Equals(uuid))
					return lClassDef;
			}
			return null;
		}

/// 
/// <summary><para>
/// Return the att definition with the give uuid
/// </para>
/// </summary>
/// <returns>AttributeDef</returns>
/// <param name="uuid">String</param>
public virtual AttributeDef getAttributeDef(String uuid)
		{
			// Every attribute of every class definition is searched, and the first matching uuid
			// wins.
			for (int i = 0; i < _modelSet.getCount(); i++)
			{
				AttributeDefList llAttrs =
					_modelSet.getItem(i).getClassDef().getAttributes();
				for (int j = 0; j < llAttrs.getCount(); j++)
				{
					AttributeDef llAttr = llAttrs.getItem(j);
					if (llAttr.getUuid().Equals(uuid))
						return llAttr;
				}
			}
			return null;
		}
/// 
/// <summary><para>
/// Force commit of replica for pending instances
/// </para>
/// </summary>
public virtual void commit()
		{
			// Each model's instance set commits in turn, in model-set order.
			for (int i=0; i<_modelSet.getCount(); i++)
			{
				InstanceSet llInstanceSet = _modelSet.getItem(i).getInstances();
				llInstanceSet.commit();
			}
		}

public virtual bool isRuntimeViewDefined()
		{
			// A runtime view counts as defined only while a file name is set. Adding or removing a
			// model in the set clears it through clearRuntimeViewReference.
			return _runtimeViewXsd != null;
		}

public virtual void setRuntimeViewXsd(String iFileName)
		{
			this._runtimeViewXsd = iFileName;
		}

public virtual void clearRuntimeViewReference()
		{
			this._runtimeViewXsd = null;
		}

private String _name;

private ModelSet _modelSet;

private String _runtimeViewXsd;
private java.util.Vector typeRestriction;
private java.util.Hashtable pointedInstances;

/// <summary>
/// These are the only names setFeature recognizes.
/// </summary>
public const String FASTPARSER = "FastParser";
public const String XSDCACHE = "XsdCache";
public const String VALIDATEXML = "ValidateXml";
	}
}
