/*
 * Writes one call to a binary stream and reads it back. The isResponse flag picks the request or
 * the response half. The two halves share the fields method, javaMethod, @params and returnValue.
 * On the server, reading a request fills method, javaMethod and @params, which the response
 * written afterwards then uses. On the client, reading the response needs the method, javaMethod
 * and @params of the request it serialized, because out and in/out values go back into those
 * holders.
 */
using com.quavanex.catjsystem.binarystream;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap.literal;

namespace com.quavanex.catjwsinfra.transport.bin
{
    /// <summary>
    /// The binary form of a call, on the binary streams. Request: VERSION, the method name, the
    /// number of parameters and each parameter value (the held value for an out or in/out
    /// parameter). Response: VERSION, whether it is an error; an error is the code, message and
    /// arguments of a CATServiceException, otherwise the return value then the values of the out and
    /// in/out parameters, which the caller's holders receive.
    /// </summary>
    public partial class BinaryEngine
    {
        public virtual void serialize(java.io.OutputStream stream)
        {
            ObjectOutputStream output = new ObjectOutputStream(stream);
            ObjectStreamHelper helper = new ObjectStreamHelper();
            output.writeObject(VERSION);
            java.util.List parameters = method.getParameters();
            if (!isResponse)
            {
                output.writeObject(method.getName().getLocalPart());
                output.writeInt(parameters.size());
                for (int i = 0; i < parameters.size(); i++)
                {
                    IParameter parameter = (IParameter)parameters.get(i);
                    // For a parameter whose directions contain OUT, dereference writes the value
                    // held by its holder, so an in/out parameter sends its current value. An in
                    // parameter is written as it is.
                    helper.putObjectToStream(output, parameter.getType(), EncoderDecoder.dereference(@params[i], parameter.getDirections()));
                }
            }
            else if (returnValue is CATServiceException)
            {
                CATServiceException error = (CATServiceException)returnValue;
                output.writeBoolean(true);
                // The reader takes these back in the same order: an int, then the message, then
                // the arguments cast to string[].
                output.writeInt(error.getErrorCode());
                output.writeObject(error.getMessage());
                output.writeObject(error.getErrorArguments());
            }
            else
            {
                output.writeBoolean(false);
                IParameter returned = method.getReturnParameter();
                // This slot is written even for a method with no return parameter, where the type
                // is null, because the reader always reads one object before the out values.
                helper.putObjectToStream(output, returned == null ? null : returned.getType(), returnValue);
                for (int i = 0; i < parameters.size(); i++)
                {
                    IParameter parameter = (IParameter)parameters.get(i);
                    // Parameters without OUT are skipped. The reader walks the same parameter list
                    // with the same test, so both sides must see the same parameter order.
                    if (parameter.getDirections().contains(IParameter.Direction.OUT))
                        helper.putObjectToStream(output, parameter.getType(), EncoderDecoder.dereference(@params[i], parameter.getDirections()));
                }
            }
            output.finish();
        }

        public virtual void deserialize(java.io.InputStream stream)
        {
            ObjectInputStream input = new ObjectInputStream(stream);
            ObjectStreamHelper helper = new ObjectStreamHelper();
            object version = input.readObject();
            // The version is checked before anything else, so a stream of another version fails
            // here instead of being misread.
            if (!VERSION.Equals(version))
                throw new com.quavanex.catjsystem.catjsyhttp.TransportException("Not a " + VERSION + " stream: " + version);
            if (!isResponse)
            {
                // The server side: find the method by name in the interface, then read the values.
                string name = (string)input.readObject();
                java.util.Iterator it = com.quavanex.catjwsinfra.transport.soap.Utilities.getWsdlToJavaMethodMap(itfDescriptor).entrySet().iterator();
                while (it.hasNext())
                {
                    java.util.Map.Entry entry = (java.util.Map.Entry)it.next();
                    // Only the local part of the name is compared, so the namespace is ignored.
                    // The loop does not stop at a match, so when two methods share a local name
                    // the last one iterated wins.
                    if (((IModelElement)entry.getKey()).getName().getLocalPart().Equals(name))
                    {
                        method = (IMethod)entry.getKey();
                        javaMethod = (java.lang.reflect.Method)entry.getValue();
                    }
                }
                if (method == null)
                    throw new com.quavanex.catjsystem.catjsyhttp.TransportException("Unknown method " + name);
                // For an out or in/out parameter, the Java parameter type is the holder class that
                // toHolder instantiates.
                java.lang.Class[] types = javaMethod.getParameterTypes();
                @params = new object[input.readInt()];
                for (int i = 0; i < @params.Length; i++)
                {
                    object value = helper.getObjectFromStream(input);
                    IParameter parameter = (IParameter)method.getParameters().get(i);
                    // The server builds a fresh holder, with null passed as the holder, and puts
                    // the received value in it, which is the in part of an in/out parameter.
                    @params[i] = parameter.getDirections().contains(IParameter.Direction.OUT) ? toHolder(types[i], null, value) : value;
                }
            }
            else if (input.readBoolean())
            {
                int code = input.readInt();
                string message = (string)input.readObject();
                returnValue = new CATServiceException(code, message, (string[])input.readObject());
            }
            else
            {
                returnValue = helper.getObjectFromStream(input);
                java.util.List parameters = method.getParameters();
                java.lang.Class[] types = javaMethod.getParameterTypes();
                for (int i = 0; i < parameters.size(); i++)
                    if (((IParameter)parameters.get(i)).getDirections().contains(IParameter.Direction.OUT))
                        @params[i] = toHolder(types[i], @params[i], helper.getObjectFromStream(input));
            }
            input.finish();
        }

        /// <summary> Sets the value into the holder (made from its class when there is none yet). </summary>
        private static object toHolder(java.lang.Class holderClass, object holder, object value)
        {
            if (holder == null)
                holder = holderClass.newInstance();
            java.lang.reflect.Method setter = null;
            java.lang.reflect.Method[] methods = holderClass.getMethods();
            // Any public setValue that takes one argument is used; when several exist, the last
            // one found wins.
            for (int i = 0; i < methods.Length; i++)
                if (methods[i].getName().Equals("setValue") && methods[i].getParameterTypes().Length == 1)
                    setter = methods[i];
            setter.invoke(holder, new object[] { value });
            return holder;
        }
    }
}
