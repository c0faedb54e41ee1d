/*
 * Serializes a SOAP envelope in two passes and serves as the encoding context that codecs call
 * back into during both. The first pass walks the object graph through registerFirstPass, counting
 * how often each object is met so that a shared object is descended into only once. The second
 * pass writes the XML; its first call to registerSecondPass turns those counts into ids, numbering
 * only objects met more than once. getSerializer picks a codec per class, with the array and
 * structure codecs as fallbacks, and isReferencable keeps the simple value classes out of id and
 * href handling; all lookup tables are built lazily and kept in instance fields.
 */
using System;

using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyreplica;

using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap.literal;

using java.util;

namespace com.quavanex.catjwsinfra.transport.soap
{
    public class SoapBuilder : IEncodingContext
    {
		#region ---- IEncodingContext implementation

        /// <summary>
        /// Used only to report that the older replica class could not be loaded.
        /// </summary>
        private static CATTrace _trace = CATTrace.getTrace(typeof(SoapBuilder));

        /// <summary>
        /// Class-to-codec table; a primitive type and its boxed class map to the same codec, so int
        /// and java.lang.Integer values are encoded alike.
        /// </summary>
        private Map _class2Encoder = null;

        /// <summary>
        /// Fallback codecs, created together with the table and shared by every class that has no
        /// entry in it.
        /// </summary>
        private ISoapSerializable _arrayDeser = null;
        private ISoapSerializable _structureDeser = null;

        /// <summary>
        /// In the first pass, maps each object to the number of times it was met; the first call of
        /// registerSecondPass replaces it with an empty map that then records the objects already
        /// written.
        /// </summary>
        private Map _declaredObjects = null;
        /// <summary>
        /// Maps each object met more than once to its id, numbered from 1; it is built once, on the
        /// first call of registerSecondPass.
        /// </summary>
        private Map _registeredObjects = null;

        /// <summary>
        /// Classes whose values are always written inline and never receive an id or an href.
        /// </summary>
        private Map _nonReferencableClasses = null;
        
        /// <summary>
        /// The envelope codec gets a null type and value. The two passes must run in this order,
        /// because the second relies on the counts gathered by the first.
        /// </summary>
        public virtual void  serialize( Envelope iEnvelope, java.io.OutputStream stream)
        {
            java.io.OutputStreamWriter osw = null;
            try
            {
                osw = new java.io.OutputStreamWriter( stream, "UTF8");
            }
            catch (java.io.UnsupportedEncodingException  e)
            {
                e.printStackTrace();
            }

            // A fresh registry for this write; codecs reference and dereference namespaces in it
            // as they nest.
            NamespaceRegistry namespaceRegistry = new NamespaceRegistry();
            EnvelopeEncoderDecoder envSerializer = new EnvelopeEncoderDecoder(iEnvelope);
            envSerializer.serializeFirstPass( null, null, this);
            envSerializer.serializeSecondPass( osw, null, null, namespaceRegistry, this);
        }
        
        /// <summary>
        /// Returns the exact table entry for the class if there is one; otherwise the array codec
        /// for any array class and the structure codec for everything else. Because sbyte[] has its
        /// own entry, byte arrays never reach the array codec.
        /// </summary>
        public virtual ISoapSerializable getSerializer( java.lang.Class iClass)
        {
            if (this._class2Encoder == null)
            {
                _class2Encoder = new HashMap();
                _class2Encoder.put(java.lang.Byte.TYPE, EncoderDecoder.ByteCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(java.lang.Byte)), EncoderDecoder.ByteCoDec);
                _class2Encoder.put(java.lang.Boolean.TYPE, EncoderDecoder.BooleanCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(java.lang.Boolean)), EncoderDecoder.BooleanCoDec);
                _class2Encoder.put(java.lang.Short.TYPE, EncoderDecoder.ShortCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(java.lang.Short)), EncoderDecoder.ShortCoDec);
                _class2Encoder.put(java.lang.Integer.TYPE, EncoderDecoder.IntegerCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(java.lang.Integer)), EncoderDecoder.IntegerCoDec);
                _class2Encoder.put(java.lang.Long.TYPE, EncoderDecoder.LongCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(java.lang.Long)), EncoderDecoder.LongCoDec);
                _class2Encoder.put(java.lang.Float.TYPE, EncoderDecoder.FloatCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(java.lang.Float)), EncoderDecoder.FloatCoDec);
                _class2Encoder.put(java.lang.Double.TYPE, EncoderDecoder.DoubleCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(java.lang.Double)), EncoderDecoder.DoubleCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(System.String)), EncoderDecoder.StringCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(sbyte[])), EncoderDecoder.ByteArrayCoDec);
                _class2Encoder.put(java.lang.Class.FromType(typeof(GregorianCalendar)), EncoderDecoder.CalendarCoDec);

                // The older replica class is looked up by name, so it gets a codec only when it
                // can be loaded; when it is absent it is skipped and the failure is only traced.
                try
                {
                    // Replicas functionnalities are going to be obsoleted
                    // This will allow to manage the last version of a replica
                    _class2Encoder.put(java.lang.Class.forName("com.quavanex.pprgenericws.pprreplica.Replica"), new ReplicaEncoderDecoder());
                }
                catch (java.lang.ClassNotFoundException)
                {
                    if (_trace.isActivated())
                        _trace.println("com.quavanex.pprgenericws.pprreplica.Replica is deprecated");
                }

                _class2Encoder.put(java.lang.Class.FromType(typeof(Replica)), new Replica2EncoderDecoder());

                _arrayDeser = new ArrayEncoderDecoder();
                _structureDeser = new StructureEncoderDecoder();

            }

            // Lookup is by exact class, so a subclass of a class in the table falls through to the
            // array or structure codec.
            ISoapSerializable soapSer = (ISoapSerializable) _class2Encoder.get(iClass);

            if (soapSer == null)
            {
                if (iClass.isArray())
                    soapSer = _arrayDeser;
                else
                    soapSer = _structureDeser;
            }
            
            return soapSer;
        }
        
        /// <summary>
        /// Adds one occurrence of the object and returns true only the first time it is met, so
        /// callers walk an object's children once even when it is reachable from several places.
        /// Example: an object met three times ends with a count of 3, and the three calls return
        /// true, false, false. Keys are compared by the map's equals and hashCode.
        /// </summary>
        public virtual bool registerFirstPass( System.Object iObject)
        {
            
            if (this._declaredObjects == null)
                _declaredObjects = new HashMap();
            
            java.lang.Integer iValue = (java.lang.Integer) _declaredObjects.get(iObject);
            
            bool result;

            if (iValue == null)
            {
                iValue = new java.lang.Integer(1);
                result = true;
            }
            else
            {
                iValue = new java.lang.Integer(iValue.intValue() + 1);
                result = false;
            }

            _declaredObjects.put(iObject, iValue);

            return result;
        }

        /// <summary>
        /// Returns 0 for an object written inline, a positive id the first time a shared object is
        /// written, and the negated id each later time so that the caller writes an href. Example:
        /// an object counted 2 in the first pass gets id 1; the first call for it returns 1 and the
        /// second returns -1. If the first pass registered nothing, every call returns 0.
        /// </summary>
        public virtual int registerSecondPass(System.Object iObject)
        {
            if (this._declaredObjects == null)
                return 0;

			if (this._registeredObjects == null)
			{

				_registeredObjects = new HashMap();

				Set keySet = _declaredObjects.keySet();

				Iterator keyIterator = keySet.iterator();

				while (keyIterator.hasNext())
				{

                    object key = keyIterator.next();

					int count = ((java.lang.Integer) _declaredObjects.get(key)).intValue();

					// Only objects met more than once get an id; ids follow the map's iteration
					// order as 1, 2, 3 and so on.
					if (count > 1)
					{

						int registerCount = _registeredObjects.size() + 1;

						_registeredObjects.put(key, new java.lang.Integer(registerCount));

					}

				}

				// From here on this map is the set of objects already written, which tells the
				// first write of an object from later ones.
				_declaredObjects = new HashMap();

			}

			java.lang.Integer value = (java.lang.Integer) _registeredObjects.get(iObject);

			if (value == null)
				return 0;

			// Already written once in this pass with its id, so the caller now writes a reference
			// to it.
			if (_declaredObjects.containsKey(iObject))
				return - value.intValue();

			// The object is stored as its own value; only the key is ever checked.
			_declaredObjects.put(iObject, iObject);

			return value.intValue();

        }
        
        /// <summary>
        /// Returns false for the primitive, boxed, string, byte array and calendar classes listed
        /// here, and true for any other class, including other arrays and replicas. Values of
        /// non-referencable classes are left out of reference counting by callers such as the array
        /// codec.
        /// </summary>
        public virtual bool isReferencable( java.lang.Class iClass)
        {
            if (this._nonReferencableClasses == null)
            {
                _nonReferencableClasses = new HashMap();
                _nonReferencableClasses.put(java.lang.Byte.TYPE, java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(java.lang.Byte)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Boolean.TYPE, java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(java.lang.Boolean)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Short.TYPE, java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(java.lang.Short)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Integer.TYPE, java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(java.lang.Integer)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Long.TYPE, java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(java.lang.Long)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Float.TYPE, java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(java.lang.Float)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Double.TYPE, java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(java.lang.Double)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(System.String)), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(sbyte[])), java.lang.Boolean.TRUE);
                _nonReferencableClasses.put(java.lang.Class.FromType(typeof(GregorianCalendar)), java.lang.Boolean.TRUE);
            }
            
            return _nonReferencableClasses.get(iClass) == null;
        }
		#endregion
    }
}
