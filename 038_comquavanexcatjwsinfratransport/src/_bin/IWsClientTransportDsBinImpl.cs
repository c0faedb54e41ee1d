/*
 * Performs a client call over the binary transport, with one BinaryEngine carrying the call out
 * and the reply back. The engine is filled with the WSDL method, arguments and Java method, and
 * the HTTP connection serializes it as the request body. A BinaryResponse wrapper then
 * deserializes the reply into the same engine. Any failure during the exchange becomes a
 * CATServiceException, and an exception sent back as the return value is rethrown.
 */
using System;
using System.Collections;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;

namespace com.quavanex.catjwsinfra.transport.bin
{
    public class IWsClientTransportDsBinImpl : IWsClientTransport
    {

        private class BinaryResponse : com.quavanex.catjsystem.catjsyhttp.IDeserializable
        {
            public BinaryResponse(BinaryEngine engine)
            {
                this.engine = engine;
            }

            /// <exception cref="com.quavanex.catjsystem.catjsyhttp.TransportException">
            /// </exception>
            public virtual void deserialize(java.io.InputStream stream)
            {
                // Flags the engine as a response before it reads the reply; the caller then takes
                // the return value from this same engine.
                engine.setResponse(true);
                engine.deserialize(stream);
            }

            private BinaryEngine engine;
        }

        /// <exception cref="com.quavanex.catjwsinfra.CATServiceException">
        /// </exception>
        public virtual System.Object invoke(InterfaceDescriptor descriptor, java.lang.reflect.Method javaMethod, System.Object[] args, System.String serviceURL)
        {
            BinaryEngine engine = new BinaryEngine();

            try
            {
                java.util.Map wsdlmap = com.quavanex.catjwsinfra.transport.soap.Utilities.getJavaToWsdlMethodMap(descriptor);
                // A Java method absent from the map gives null here, and the getSoapAction call
                // below then fails into the catch.
                IMethod method = (IMethod)wsdlmap.get(javaMethod);
                engine.setMethod(method);
                engine.setParams(args);
                engine.setJavaMethod(javaMethod);

                java.util.Hashtable httpHeaders = new java.util.Hashtable();
                // The SOAPAction value is sent wrapped in double quotes.
                httpHeaders.put("SOAPAction", "\"" + method.getSoapAction() + "\"");
                httpHeaders.put("Content-Type", Constants.HEADERVAL_CONTENT_BINARY);
                // Invoke the transport using a ser-deser pair
                HttpConnection httpConnection = new HttpConnection();
                com.quavanex.catjsystem.catjsyhttp.IDeserializable response=new BinaryResponse(engine);
                httpConnection.transport(serviceURL, httpHeaders, engine, response);
            }
            catch (System.Exception e)
            {
                throw new CATServiceException(com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
            }
            System.Object retValue = engine.getReturnValue();
            // A server-side error arrives as the return value rather than as a transport failure.
            if (retValue is CATServiceException)
                throw (CATServiceException)retValue;
            return retValue;
        }
    }
}
