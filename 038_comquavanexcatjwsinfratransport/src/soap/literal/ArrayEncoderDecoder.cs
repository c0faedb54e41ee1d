/*
 * Decodes and encodes SOAP arrays whose items appear as repeated child elements, handing each item
 * to the codec for the component class. Decoding is driven by parser callbacks: startElement
 * pushes an ArrayContext and the component class, each item's id and href are recorded when the
 * item starts, its decoded value is appended when it ends, and endElement pops both and builds the
 * typed array. An item given by an href that is not yet resolved leaves a placeholder and
 * registers a ResolveCallback that fills the slot later. Encoding follows the builder's two
 * passes: the first registers referencable items, and the second writes each item inline, with an
 * id, or as an href.
 */
using System;

using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyhttp;

using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjsystem.catjsyxmlparser;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
    
    
    public class ArrayEncoderDecoder : EncoderDecoder
    {
        /// <summary>
        /// Runs on the array's own element. The class expected there must be an array other than
        /// sbyte[], which has its own codec; anything else is rejected with a ParserException.
        /// </summary>
        public override void  startElement( System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
        {
            java.lang.Class arrayClass = context.peekCurrentClass();
            if (!arrayClass.isArray() || arrayClass == java.lang.Class.FromType(typeof(sbyte[])))
                throw new ParserException("ArrayEncoderDecoder cannot process " + arrayClass.getName());
            
            arrayClass = arrayClass.getComponentType();
            
            // special case for arrays
            // these are like struct containing "items" - no enclosing element is transported
            ArrayContext newCtxt = new ArrayContext();
            // The nil flag is kept so that endElement reports null, even though items are still
            // collected.
            newCtxt._isNull = context.isNullValue(attributes);
            newCtxt.SubElementClass = arrayClass;
            // One item codec is looked up here and reused for every item of this array.
            newCtxt.SubElementCodec = context.getDeserializer(newCtxt.SubElementClass);	
            
            // sauve le contexte des tableaux precedents
            context.pushArrayOrStructureContext(newCtxt);
            // builds the context for the children serializers
            context.pushCurrentClass(arrayClass);
        }
        
        /// <summary>
        /// The items read become the array of the component class (an int[] for int items); late
        /// href items are then written into that array.
        /// </summary>
        public override void  endElement( System.String uri, System.String localName, IDecodingContext context)
        {
            // Pops in the reverse order of the pushes in startElement, leaving the enclosing array
            // or structure context on top.
            context.popCurrentClass();
            ArrayContext ac = (ArrayContext) context.popArrayOrStructureContext();
            // Null entries are not copied, so a primitive array keeps its default value in that
            // slot and an object array keeps null; an unresolved href slot stays in this state
            // until its callback runs. Example: items 1, null, 3 read into an int[] give {1, 0,
            // 3}.
            ac._finalArray = java.lang.reflect.Array.newInstance(ac.SubElementClass, ac.SubElements.size());
            for (int i = 0; i < ac.SubElements.size(); i++)
                if (ac.SubElements.get(i) != null)
                    java.lang.reflect.Array.set(ac._finalArray, i, ac.SubElements.get(i));
            // _finalArray is set even for a nil element, so a late callback writes into it rather
            // than into the item list.
            context.setCurrentObject(ac._isNull ? null : ac._finalArray);
        }
        
        /// <summary>
        /// Text directly inside the array element carries no data and is ignored.
        /// </summary>
        public override void  characters( char[] ch, int start, int length)
        {
        }
        
        /// <summary>
        /// Called once for each item before it is parsed. The item's id and href are stored on the
        /// array context, replacing those of the previous item, and the returned component codec
        /// parses the item.
        /// </summary>
        public override ISaxParser startSubElement( System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
        {
            ArrayContext ac = (ArrayContext) context.peekArrayOrStructureContext();
            
            ac._globalId = context.getIdAttribute(attributes);
            ac._hrefId = context.getHrefAttribute(attributes);
            
            return ac.SubElementCodec;
        }
        
        /// <summary>
        /// Called after each item. An id makes the decoded item available to later hrefs. An href
        /// takes the object already decoded under that id; if none is known yet, it appends null
        /// and registers a callback with the index of that slot. Example: with two items already
        /// read, an unresolved href becomes slot 2.
        /// </summary>
        public override void  endSubElement( System.String uri, System.String localName, IDecodingContext context)
        {
            ArrayContext ac = (ArrayContext) context.peekArrayOrStructureContext();
            
            if (ac._globalId != null)
                context.putIdObject(ac._globalId, context.getCurrentObject());
            
            if (ac._hrefId != null)
            {
                System.Object value = context.getIdObject(ac._hrefId);
                ac.SubElements.add(value);
                
                if (value == null)
                {
                    context.setResolveCallback(ac._hrefId, new ArrayEncoderDecoder.ResolveCallback(ac, ac.SubElements.size() - 1));
                }
            }
            else
                ac.SubElements.add(context.getCurrentObject());
            
        }
        
        /// <summary>
        /// Does nothing for a null or non-array value, or for arrays of non-referencable classes.
        /// Otherwise each non-null element is registered, and its children are walked only when
        /// registerFirstPass reports a first sighting. Example: for items a, b, a, both a and b are
        /// walked once, and a ends with a count of 2.
        /// </summary>
        public override void  serializeFirstPass( IType type, System.Object value, IEncodingContext context)
        {
            // check that the value is indeed an array
            if (value != null && java.lang.Class.FromType(value.GetType()).isArray())
            {
                java.lang.Class eltType = java.lang.Class.FromType(value.GetType()).getComponentType();
                if (context.isReferencable(eltType))
                {
                    ISoapSerializable iSer = context.getSerializer(eltType);
                    IArrayType iType = (IArrayType) type;
                    
                    for (int i = 0; i < java.lang.reflect.Array.getLength(value); i++)
                    {
                        System.Object elt = java.lang.reflect.Array.get(value, i);
                        if (elt == null)
                            continue;
                        if (context.registerFirstPass(elt))
                            iSer.serializeFirstPass(iType.getElementType(), elt, context);
                    }
                }
            }
        }
        
        public override void  serializeSecondPass( java.io.Writer writer, IType type, System.Object value, NamespaceRegistry registry, IEncodingContext context)
        {
            // The namespace reference count is taken before writing and compared after, so an
            // unbalanced reference made by this codec or by the item codecs is reported.
            int refcount = registry.getReferencedNamespaceCount();
            
            try
            {
                IArrayType arrayType = (IArrayType) type;
                System.String eltName = ((IArrayType) type).getElementName();
                
                // convert from primitive arrays to their object equivalents (also when a WSDL
                // names the array type itself, e.g. ArrayOfInt)
                System.Object[] objArray = null;
                // The boxed type is chosen by the type's QName or by the runtime array class.
                // Byte, string and dateTime arrays are recognized by QName only, and any other
                // value is used as an object array.
                if (((IArrayType) type).getName().Equals(IArrayType_Fields.BOOLEANARRAY_QNAME) || value is bool[])
                {
                    bool[] boolArray = (bool[]) value;
                    objArray = new java.lang.Boolean[boolArray.Length];
                    for (int i = 0; i < boolArray.Length; i++)
                        objArray[i] = new java.lang.Boolean(boolArray[i]);
                }
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.SHORTARRAY_QNAME) || value is short[])
                {
                    short[] shortArray = (short[]) value;
                    objArray = new java.lang.Short[shortArray.Length];
                    for (int i = 0; i < shortArray.Length; i++)
                        objArray[i] = new java.lang.Short(shortArray[i]);
                }
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.INTARRAY_QNAME) || value is int[])
                {
                    int[] intArray = (int[]) value;
                    objArray = new java.lang.Integer[intArray.Length];
                    for (int i = 0; i < intArray.Length; i++)
                        objArray[i] = new java.lang.Integer(intArray[i]);
                }
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.BYTEARRAY_QNAME))
                {
                    sbyte[] byteArray = (sbyte[]) value;
                    objArray = new java.lang.Byte[byteArray.Length];
                    for (int i = 0; i < byteArray.Length; i++)
                        objArray[i] = new java.lang.Byte(byteArray[i]);
                }
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.LONGARRAY_QNAME) || value is long[])
                {
                    long[] longArray = (long[]) value;
                    objArray = new java.lang.Long[longArray.Length];
                    for (int i = 0; i < longArray.Length; i++)
                        objArray[i] = new java.lang.Long(longArray[i]);
                }
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.FLOATARRAY_QNAME) || value is float[])
                {
                    float[] floatArray = (float[]) value;
                    objArray = new java.lang.Float[floatArray.Length];
                    for (int i = 0; i < floatArray.Length; i++)
                        objArray[i] = new java.lang.Float(floatArray[i]);
                }
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.DOUBLEARRAY_QNAME) || value is double[])
                {
                    double[] doubleArray = (double[]) value;
                    objArray = new java.lang.Double[doubleArray.Length];
                    for (int i = 0; i < doubleArray.Length; i++)
                        objArray[i] = new java.lang.Double(doubleArray[i]);
                }
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.STRINGARRAY_QNAME))
                    objArray = (System.Object[]) value;
                else if (((IArrayType) type).getName().Equals(IArrayType_Fields.DATETIMEARRAY_QNAME))
                    objArray = (java.util.GregorianCalendar[]) value;
                else
                    objArray = (System.Object[]) value;
                
                System.String eltNamespaceURI = ((IArrayType) type).getName().getNamespaceURI();
                
                // The namespace of the array type's QName supplies the prefix of every item
                // element and is released after the last item.
                NamespaceRegistry.Reference reference = registry.referenceNamespace(eltNamespaceURI);
                
                // write all (copy) the subelements of the array 
                // find the typecode of the subelement
                java.lang.Class subeltClass = java.lang.Class.FromType(objArray.GetType()).getComponentType();
                // For a converted primitive array this is the boxed class, which maps to the same
                // codec as the primitive.
                ISoapSerializable ser = context.getSerializer(subeltClass);
                
                for (int i = 0; i < objArray.Length; i++)
                {
                    writer.write("<");
                    writer.write(reference.getPrefix());
                    writer.write(":");
                    writer.write(eltName);
                    
                    // A null item becomes a self-closing nil element.
                    if (objArray[i] == null)
                    {
                        writer.write(" xsi:nil=\"true\"/>");
                    }
                    else
                    {
                        // Example: for items a, b, a, where a is shared with id 1, this writes an
                        // item element with id="id-1" and content for the first a, a plain item
                        // element for b, and a self-closing element with href="#id-1" for the
                        // second a, which has no content and no end tag.
                        int regi = context.registerSecondPass(objArray[i]);
                        if (regi < 0)
                        {
                            writer.write(" href=\"#id-");
                            writer.write(System.Convert.ToString(-1 * regi));
                            writer.write("\"/>");
                        }
                        else
                        {
                            if (regi == 0)
                                writer.write(">");
                            else
                            {
                                writer.write(" id=\"id-");
                                writer.write(System.Convert.ToString(regi));
                                writer.write("\">");
                            }
                            ser.serializeSecondPass(writer, arrayType.getElementType(), objArray[i], registry, context);
                            
                            // end tag
                            writer.write("</");
                            writer.write(reference.getPrefix());
                            writer.write(":");
                            writer.write(eltName);
                            writer.write(">");
                        }
                    }
                }

				registry.dereferenceNamespace(eltNamespaceURI);
            }
            catch (java.io.IOException e)
            {
                // I/O failures, and any other exception, are wrapped in a TransportException whose
                // message carries the type name and the value.
                throw new com.quavanex.catjsystem.catjsyhttp.TransportException("I/O exception while serializing type " + type.getName() + " value = " + value, e);
            }
            catch (System.Exception e)
            {
                throw new com.quavanex.catjsystem.catjsyhttp.TransportException("Exception while serializing type " + type.getName() + " value = " + value, com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
            }
            
            // Reached only when writing succeeded, since both catch blocks rethrow.
            if (refcount != registry.getReferencedNamespaceCount())
                throw new com.quavanex.catjsystem.catjsyhttp.TransportException("Invalid namespace refcount");
        }
        
        /// <summary>
        /// Decoding state for one array element, kept on the context's stack so that nested arrays
        /// and structures each have their own.
        /// </summary>
        private class ArrayContext
        {
            public ArrayContext()
            {
                SubElements = new java.util.ArrayList();
            }
            
            /// <summary>
            /// Decoded items in document order; an unresolved href holds null at its index until it
            /// is resolved.
            /// </summary>
            public java.util.ArrayList SubElements;
            public java.lang.Class SubElementClass;
            public ISoapDeserializable SubElementCodec;
            
            public bool _isNull;
            /// <summary>
            /// Id and href of the item being parsed now, set again by startSubElement for each
            /// item.
            /// </summary>
            public System.String _globalId;
            public System.String _hrefId;
            /// <summary>
            /// Null until endElement builds the typed array; ResolveCallback checks it to decide
            /// where to write.
            /// </summary>
            public System.Object _finalArray;
        }

		/// <summary>
		/// Fills one array slot when the object an href points to is decoded after the item that
		/// referenced it.
		/// </summary>
		private class ResolveCallback : ISoapResolveCallback
	{
		private ArrayEncoderDecoder.ArrayContext _arrayContext;
		private int _rank;

		public ResolveCallback(ArrayEncoderDecoder.ArrayContext iArrayContext, int rank)
		{
			this._arrayContext = iArrayContext;
			this._rank = rank;
		}

		#region ISoapResolveCallback Members

		/// <summary>
		/// Writes into the item list while the array has not been built, so that endElement copies
		/// the value; once the array exists, writes straight into it at the same index.
		/// </summary>
		public virtual void resolve(object value)
		{
			if (this._arrayContext._finalArray == null)
				_arrayContext.SubElements.set(_rank, value);
			else
				java.lang.reflect.Array.set(_arrayContext._finalArray, _rank, value);
		}

		#endregion
	}
    }
}
