/*
 * Stream extension that reads objects straight from an object input stream and, when writing,
 * keeps the declared model type of the value on a stack for the duration of the write.
 */
using System;
using System.Collections;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.catjwsinfra.catjwsitools.model;
using System.IO;

namespace com.quavanex.catjwsinfra.transport.bin
{
    public class ObjectStreamHelper : IStreamExtension
    {
        private const System.SByte EXCEPTION = 48;

        private const System.SByte CALENDAR = 49;

        private const System.SByte STRUCTURE = 50;

        /// <pseudo>
        /// <param name="stream"></param>
        /// <returns></returns>
        /// <exception cref="java.io.IOException"></exception>
        /// </pseudo>
        public virtual System.Object getObjectFromStream(ObjectInputStream stream)
        {
            return stream.readObject();
        }

        /// <pseudo>
        /// <param name="stream"></param>
        /// <param name="value"></param>
        /// <param name="type"></param>
        /// <exception cref="java.io.IOException"></exception>
        /// </pseudo>
        public virtual void putObjectToStream(ObjectOutputStream stream, IType type, System.Object value)
        {
            com.quavanex.catjwsinfra.catjwsitools.model.IType typeToWrite = type;
			// For an array type the element type is pushed, so an array of some structure type
			// records the structure type rather than the array type.
			if (type is IArrayType)
			{
                com.quavanex.catjwsinfra.catjwsitools.model.IArrayType arrayType = (IArrayType)type;
                typeToWrite = arrayType.getElementType();
			}
            // Push and pop bracket the write, so the stack returns to its previous depth once
            // writeObject returns.
            typeStack.push(typeToWrite);
            stream.writeObject(value);
            typeStack.pop();
        }

        private java.util.Stack typeStack;

        public ObjectStreamHelper()
        {
            typeStack = new java.util.Stack();
        }
    }
}
