/*
 * Holds the state of one binary web-service call and acts as both its serializer and its
 * deserializer. The client transport fills in the method, arguments and Java method, hands the
 * engine to the HTTP layer to write the request, then reads the reply into the same object and
 * takes the return value from it. The server transport sets the interface descriptor, reads the
 * request, invokes the method, stores the result and writes the response.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;
namespace com.quavanex.catjwsinfra.transport.bin
{
    public partial class BinaryEngine : com.quavanex.catjsystem.catjsyhttp.ISerializable, com.quavanex.catjsystem.catjsyhttp.IDeserializable
    {
        private static CATTrace _trace = CATTrace.getTrace(typeof(BinaryEngine));
        private const System.String VERSION = "BinarySoap 1.0";


        public virtual void setInterfaceDescriptor(InterfaceDescriptor itfDescriptor)
        {
            this.itfDescriptor = itfDescriptor;
        }
        private InterfaceDescriptor itfDescriptor;

        public virtual java.lang.reflect.Method getJavaMethod()
        {
            return this.javaMethod;
        }
        public virtual void setJavaMethod(java.lang.reflect.Method javaMethod)
        {
            this.javaMethod = javaMethod;
        }
        private java.lang.reflect.Method javaMethod;
        public virtual System.Object[] getParams()
        {
            return this.@params;
        }
		public virtual void  setParams(System.Object[] @params)
		{
			this.@params = @params;
		}
        private System.Object[] @params;

        public virtual System.Object getReturnValue()
        {
            return this.returnValue;
        }
		public virtual void  setReturnValue(System.Object returnValue)
		{
			this.returnValue = returnValue;
		}
        /// <summary>
        /// May hold a CATServiceException instead of a result, which the client transport rethrows
        /// rather than returns.
        /// </summary>
        private System.Object returnValue;



		public virtual void  setMethod(IMethod method)
		{
			this.method = method;
		}
        private IMethod method;

        public virtual void setResponse(bool b)
        {
            isResponse = b;
        }
        /// <summary>
        /// False on a new engine; both transports set it just before the response is read or
        /// written.
        /// </summary>
        private bool isResponse;
    }
}
