/*
 * Turns XML schema objects into IType model objects, using one QName-keyed map shared with the
 * caller. The map holds raw schema objects and finished ITypes side by side. The constructor seeds
 * it with built-in XSD primitives, each carrying a "java.type" extension. createType then
 * overwrites schema entries with built types as it resolves them, recursing into element, field
 * and base types. processDocumentLiteralWrappedPart reads a wrapped element's sequence into
 * ParameterDescription values, toDescription pulls documentation text out of annotations, and
 * xsdToJava maps a QName to a Java class name through the namespace-to-package map.
 */
using System.Xml.Schema;
using System.Xml;

using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using global::java.lang;
using global::java.util;
using javax.xml.@namespace;
using System;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl
{
	public class WSDLFactory:FactoryBase
	{
		/// <summary>
		/// One operation parameter. Its identity is the name and type only; the description takes
		/// no part in equality or hashing.
		/// </summary>
		[JavaFlags(40)]
		public class ParameterDescription
		{
			public virtual string getName()
			{
				return _name;
			}
			public virtual javax.xml.@namespace.QName getType()
			{
				return _type;
			}
			public virtual string getDescription()
			{
				return _description;
			}
			[JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
			public ParameterDescription(string name, javax.xml.@namespace.QName type, string description)
			{
				// The description may be null, but a missing name or type is rejected here. The
				// later calls to GetHashCode and Equals depend on _type being non-null.
				if (name == null || type == null)
					throw new FrontendException(new global::java.lang.StringBuffer().append("WSDLFrontend error: invalid ParameterDescription {").append(name).append(", ").append(type).append("}").ToString());
				this._name = name;
				this._type = type;
				this._description = description;
			}
			
			public override int GetHashCode()
			{
				// Combines only the name and type, so hashing stays in line with Equals, which
				// ignores the description.
				return StringImpl.hashCode(_name) ^ _type.GetHashCode();
			}
			
			public override bool Equals(object o)
			{
				if (o is ParameterDescription)
				{
					ParameterDescription desc = (ParameterDescription) o;
					return StringImpl.equals(this._name, desc._name) && this._type.Equals(desc._type);
				}
				return false;
			}
			
			public override string ToString()
			{
				return new global::java.lang.StringBuffer().append("{").append(_name).append(", ").append(_type).append("}").ToString();
			}

			[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
			[JavaFlags(4227077)]
			public virtual new object MemberwiseClone()
			{
				ObjectImpl.clone(this);
				return base.MemberwiseClone();
			}
			
			private string _name;
			private javax.xml.@namespace.QName _type;
			private string _description;
		}
		
		/// <summary>
		/// Caller-owned map from QName to either a schema object (element, complex or simple type)
		/// or a built IType. createType replaces the first kind with the second, so a later lookup
		/// of the same name returns the cached model type.
		/// </summary>
		[JavaFlags(0)]
		public global::java.util.Map _types;
		/// <summary>
		/// Maps a namespace URI to the Java package name that xsdToJava puts in front of local
		/// names from that namespace.
		/// </summary>
		[JavaFlags(0)]
		public global::java.util.Map _namespacePackageMap;

		/// <summary>
		/// Seeds the caller's map, overwriting any entries already under these keys. Several XSD
		/// names share one IType instance, so integer, positiveInteger, unsignedInt and the others
		/// all resolve to the same int type object. Each JavaType holds a Java type name and the
		/// source text of its default value.
		/// </summary>
		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
		[JavaFlags(0)]
		public WSDLFactory(global::java.util.Map types, global::java.util.Map namespacePackageMap)
		{
            _types = types;
            _namespacePackageMap = namespacePackageMap;
			IType booleanType = new TypeBase(IType_Fields.BOOLEAN_QNAME);
			booleanType.addExtension("java.type", new JavaType("boolean", "false", booleanType));
			_types.put(IType_Fields.BOOLEAN_QNAME, booleanType);

			IType byteType = new TypeBase(IType_Fields.BYTE_QNAME);
			byteType.addExtension("java.type", new JavaType("byte", "(byte)0", byteType));
			_types.put(IType_Fields.BYTE_QNAME, byteType);
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "unsignedByte"), byteType); 

			IType shortType = new TypeBase(IType_Fields.SHORT_QNAME);
			shortType.addExtension("java.type", new JavaType("short", "(short)0", shortType));
			_types.put(IType_Fields.SHORT_QNAME, shortType);
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "unsignedShort"), shortType); 

			IType intType = new TypeBase(IType_Fields.INT_QNAME);
			// Builds the one-character default "0" for int and, below, for long.
			intType.addExtension("java.type", new JavaType("int", new System.String('0',1), intType));
			_types.put(IType_Fields.INT_QNAME, intType);
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "integer"), intType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "positiveInteger"), intType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "negativeInteger"), intType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "nonPositiveInteger"), intType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "nonNegativeInteger"), intType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "unsignedInt"), intType); 

			IType longType = new TypeBase(IType_Fields.LONG_QNAME);
			longType.addExtension("java.type", new JavaType("long", new System.String('0',1), longType));
			_types.put(IType_Fields.LONG_QNAME, longType);
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "unsignedLong"), longType); 

			IType floatType = new TypeBase(IType_Fields.FLOAT_QNAME);
			floatType.addExtension("java.type", new JavaType("float", "0.0f", floatType));
			_types.put(IType_Fields.FLOAT_QNAME, floatType);

			IType doubleType = new TypeBase(IType_Fields.DOUBLE_QNAME);
			doubleType.addExtension("java.type", new JavaType("double", "0.0", doubleType));
			_types.put(IType_Fields.DOUBLE_QNAME, doubleType);
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "decimal"), doubleType); 

			IType stringType = new TypeBase(IType_Fields.STRING_QNAME);
			stringType.addExtension("java.type", new JavaType("java.lang.String", "null", stringType));
			_types.put(IType_Fields.STRING_QNAME, stringType);
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "normalizedString"), stringType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "NMTOKEN"), stringType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "NMTOKENS"), stringType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "ID"), stringType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "IDREF"), stringType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "IDREFS"), stringType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "ENTITY"), stringType); 
			_types.put(new javax.xml.@namespace.QName("http://www.w3.org/2001/XMLSchema", "ENTITIES"), stringType); 

			IType calendarType = new TypeBase(IType_Fields.DATETYPE_QNAME);
			calendarType.addExtension("java.type", new JavaType("java.util.GregorianCalendar", "null", calendarType));
			_types.put(IType_Fields.DATETYPE_QNAME, calendarType);

			// The untyped replica name maps to the generic Replica Java class and has a default of
			// null.
			IReplicaType untypedType = new ReplicaType(IReplicaType_Fields.UNTYPED_QNAME, null, null);
			untypedType.addExtension("java.type", new JavaType("com.quavanex.catjsystem.catjsyreplica.Replica", "null", untypedType));
			_types.put(IReplicaType_Fields.UNTYPED_QNAME, untypedType);

			// A single dimension of int.MaxValue is the same value createType gives an unbounded
			// maxOccurs, so byte[] is an unbounded one-dimensional array of the byte type with an
			// empty dimension name.
			List length = new ArrayList();
			length.add(new Integer(int.MaxValue));
			ArrayType byteArrayType = new ArrayType(IArrayType_Fields.BYTEARRAY_QNAME, length, "");
			byteArrayType.setElementType(byteType);
			byteArrayType.addExtension("java.type", new JavaType("byte[]", "null", byteArrayType));
			_types.put(IArrayType_Fields.BYTEARRAY_QNAME, byteArrayType);
		}
		
	    /// <summary>
	    /// Returns the cached IType when there is one. Otherwise it converts the schema object
	    /// found under the name, stores the result back under that name and returns it. A null
	    /// name, a missing entry, or a schema object that none of the cases below can convert
	    /// raises FrontendException.
	    /// </summary>
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
	    public virtual IType createType(javax.xml.@namespace.QName typeName)
	    {
	    	if (typeName == null)
	            throw new FrontendException("WSDLFrontend error: Invalid type name");
            
            object xsdType = _types.get(typeName);
            if (!(xsdType is IType))
            {
            	System.String namespaceURI = typeName.getNamespaceURI();
            	// Every namespace starting with "urn:com:quavanex:plmdataset:" maps to the generic
            	// Replica Java type without looking at any schema.
            	if (StringImpl.startsWith(namespaceURI, new StringBuffer().append("urn:com:quavanex:plmdataset").append(':').ToString()))
            	{
                    // Stored in the map, so later requests for this name come back from the cache.
                    IReplicaType type = new ReplicaType(typeName, null, null);
                    type.addExtension("java.type", new JavaType("com.quavanex.catjsystem.catjsyreplica.Replica", "null", type));
                    _types.put(typeName, type);
                    xsdType = type;
            	}
            	else
            	{
	            	// A complex type converts only when its particle is a sequence with at least
	            	// one item whose first item is an element. An empty sequence or another
	            	// particle kind leaves xsdType unconverted and ends in the error below.
	            	if (xsdType is XmlSchemaComplexType) // xsd:complexType or wsdl:message
	            	{
	            	    XmlSchemaComplexType complexType = (XmlSchemaComplexType) xsdType;
    	                XmlSchemaParticle particle = complexType.Particle;
                        if (particle is XmlSchemaSequence)
                        {
                           XmlSchemaSequence sequence = (XmlSchemaSequence) particle;
                           XmlSchemaObjectCollection items = sequence.Items;
                           int n = items.Count;
                           if (n > 0)
                           {
                               object item = items[0];
                               if (item is XmlSchemaElement)
                               {
                                    XmlSchemaElement element = (XmlSchemaElement) item;
                                    // An unbounded maxOccurs arrives as decimal.MaxValue and
                                    // becomes int.MaxValue; maxOccurs="5" becomes 5, and the
                                    // default of 1 stays 1.
                                    int maxOccurs = !element.MaxOccurs.Equals(decimal.MaxValue) ? decimal.ToInt32(element.MaxOccurs) : (System.Int32.MaxValue);
                                    // A sequence with exactly one repeating element becomes an
                                    // array. For example, a single element item of xsd:string with
                                    // maxOccurs="unbounded" yields an ArrayType with one dimension
                                    // of int.MaxValue, dimension name item, and Java type
                                    // java.lang.String[]. Any other sequence becomes a structure.
                                    if ((n == 1) && (maxOccurs > 1))
                                    {
                                        javax.xml.@namespace.QName elementType = WSDLFrontend.XmlQualifiedNameToQName(element.SchemaTypeName);
                                        System.String dimName = element.Name;
                                        // An element given by ref has no name of its own. The
                                        // referenced global element is looked up in the map, and
                                        // its name and type are used instead.
                                        if (dimName == null)
                                        {
                                            elementType = WSDLFrontend.XmlQualifiedNameToQName(element.RefName);
                                            if (elementType == null)
                                            {
                                                throw new FrontendException(new StringBuffer().append("WSDLFrontend error: Missing array type ").append(xsdType).ToString());
                                            }
                                            item = (XmlSchemaObject) _types.get(elementType);
                                            if (item is XmlSchemaElement)
                                            {
                                                element = (XmlSchemaElement) item;
                                                dimName = element.Name;
                                                elementType = WSDLFrontend.XmlQualifiedNameToQName(element.SchemaTypeName);
                                                if ((dimName == null) || (elementType == null))
                                                {
                                                    throw new FrontendException(new StringBuffer().append("WSDLFrontend error: Invalid ref array type ").append(item).ToString());
                                                }
                                            } else throw new FrontendException(new StringBuffer().append("WSDLFrontend error: Missing ref array type ").append(item).ToString());
                                        }
                                        List dimensions = new ArrayList();
                                        dimensions.add(new Integer(maxOccurs));
                                        ArrayType arrayType = new ArrayType(typeName, dimensions, dimName);
                                        // The array is stored before the element type is resolved,
                                        // so a recursive request for this name returns the array
                                        // rather than converting it again.
                                        _types.put(typeName, arrayType);
	                            	    IType javaElementType = createType(elementType);
		                                arrayType.setElementType(javaElementType);
		                                // The Java name of the array is the element's Java name
		                                // with [] appended, so the element type must already carry
		                                // a "java.type" extension.
		                                JavaType javaType = (JavaType) javaElementType.getExtension("java.type");
		                                arrayType.addExtension("java.type", new JavaType(new StringBuffer().append(javaType.getName()).append("[]").ToString(), "null", arrayType));
		                                xsdType = arrayType;
        		                   }
    	            			   else
    	            			    {
	                    	            // The structure gets a Java class name from xsdToJava and
	                    	            // is stored before its fields are resolved, so a field
	                    	            // that refers back to this type gets the same object.
	                    	            StructureType structureType = new StructureType(typeName, null, null, IModelElement_Fields.CAA_INTERNAL);
	                        	        structureType.addExtension("java.type", new JavaType(xsdToJava(typeName), "null", structureType));
	                            	    _types.put(typeName, structureType);
		                                List fields = new ArrayList();
		                                for(int i = 0; i < n; i++)
		                                {
		                                    // Every item in a structure's sequence must be an
		                                    // element, since each one is cast without a check.
		                                    // Each becomes a field with an unqualified QName of
		                                    // its element name.
		                                    element = (XmlSchemaElement) items[i];
		                                    System.String fieldName = element.Name;
		                                    javax.xml.@namespace.QName fieldType = WSDLFrontend.XmlQualifiedNameToQName(element.SchemaTypeName);
	                                	    IType javaFieldType = createType(fieldType);
	                                    	IField field = createField(new javax.xml.@namespace.QName(fieldName), toDescription(element), null, javaFieldType);
	                                    	fields.add(field);
    		                            }
		                                structureType.setFields(fields);
    		                            xsdType = structureType;
        		                    }
                               }
    	            	    }
	            	    } // xsd:simpleType
	            	} else if (xsdType is XmlSchemaSimpleType) 
                    {
                        // A simple type resolves to whatever its base type resolves to, and that
                        // same IType is then stored under this name too. For example, a
                        // restriction of xsd:string maps to the shared string type object.
                        XmlSchemaSimpleType simpleType = (XmlSchemaSimpleType) xsdType;
                        object baseType = simpleType.BaseSchemaType;
                        if (baseType is XmlSchemaType) 
                        {
                            XmlSchemaType baseXsdType = (XmlSchemaType) baseType;
                            javax.xml.@namespace.QName baseTypeName = WSDLFrontend.XmlQualifiedNameToQName(baseXsdType.QualifiedName);
                            xsdType = createType(baseTypeName);
                            _types.put(typeName, xsdType);
                        }
                    }
	            }
	            // This catches names with no entry at all, as well as schema objects that no
	            // branch above converted.
	            if (!(xsdType is IType))
		            throw new FrontendException(new StringBuffer().append("WSDLFrontend error: The type ").append(typeName).append(" is not defined").ToString());
            }
            return (IType) xsdType;
        }

	    /// <summary>
	    /// Reads the parameters of a document/literal wrapped part from the named element's
	    /// anonymous complex type. An element that is not in the map gives an empty list, as does a
	    /// particle that is not a sequence. An anonymous type that is not complex throws. Items
	    /// that are not elements are skipped, and each remaining element becomes a parameter in
	    /// sequence order.
	    /// </summary>
	    [JavaFlags(0)]
	    [JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
	    public virtual global::java.util.List processDocumentLiteralWrappedPart(javax.xml.@namespace.QName elementName)
	    {
	        List parameters = new ArrayList();
	        if (_types.get(elementName) is XmlSchemaElement)
	        {
	            XmlSchemaElement element = (XmlSchemaElement) _types.get(elementName);
	            if (element.SchemaType is XmlSchemaComplexType)
	            {
	            	XmlSchemaComplexType complexType = (XmlSchemaComplexType) element.SchemaType;
		            if (complexType.Particle is XmlSchemaSequence)
		            {
		                XmlSchemaSequence sequence = (XmlSchemaSequence) complexType.Particle;
		                XmlSchemaObjectCollection items = sequence.Items;
		                for (int i = 0, n = items.Count; i < n; i++)
		                {
		                    XmlSchemaObject item = items[i];
                            if (item is XmlSchemaElement)
                            {
                                XmlSchemaElement elem = (XmlSchemaElement) item;
                                System.String paramName = elem.Name;
                                javax.xml.@namespace.QName paramType = WSDLFrontend.XmlQualifiedNameToQName(elem.SchemaTypeName);
                                System.String description = toDescription(elem);
                                // An element without a name, such as one given by ref, or one
                                // whose converted type is null, makes the ParameterDescription
                                // constructor throw FrontendException.
                                parameters.add(new ParameterDescription(paramName, paramType, description));
                            }
		                }
		            }
	            } else
	                throw new FrontendException(new StringBuffer().append("WSDLFrontend error: Invalid definition for WSDL part: ").append(elementName).ToString());
	        }
	        return parameters;
        }
	    
        /// <summary>
        /// For a namespace mapped to package p.q, the local name Part gives p.q.Part. Namespaces
        /// with no mapping go to MainUtils.xsdToJava instead.
        /// </summary>
        [JavaFlags(0)]
        [JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
        public virtual System.String xsdToJava(javax.xml.@namespace.QName qname)
        {
        	System.String @namespace = qname.getNamespaceURI();
            if (_namespacePackageMap.containsKey(@namespace))
            {
                return new StringBuffer().append((System.String) _namespacePackageMap.get(@namespace)).append(".").append(qname.getLocalPart()).ToString();
    	    }
            return MainUtils.xsdToJava(qname);
        }

        /// <summary>
        /// Only the first documentation item in the annotation is used. The result is null when the
        /// element has no annotation or its annotation has no documentation.
        /// </summary>
        [JavaFlags(8)]
        public static System.String toDescription(XmlSchemaElement element)
        {
        	System.String description = null;
        	XmlSchemaAnnotation annotation = element.Annotation;
            if (annotation != null)
            {
                XmlSchemaObjectCollection items = annotation.Items;
                for (int i = 0, n = items.Count; i < n; i++)
                {
                    XmlSchemaObject item = items[i];
                    if (item is XmlSchemaDocumentation) 
                    {
                        XmlSchemaDocumentation documentation = (XmlSchemaDocumentation) item;
                        XmlNode[] markup = documentation.Markup;
                        description = WSDLFrontend.toDescription(markup);
                        break;
                    }
                }
            }
	        return description;
        }

		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public override object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		[JavaFlags(4227073)]
		public override string ToString()
		{
			return ObjectImpl.jloToString(this);
		}
	}
}
