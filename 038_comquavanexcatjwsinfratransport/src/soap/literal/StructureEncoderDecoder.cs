/*
 * Decodes a structure element into a new instance of the class that the parent decoder pushed on
 * the context. startElement creates the object and pushes a StructureContext holding it and its
 * null flag. endElement pops that context and publishes the object, or null, as the current
 * object. ResolveCallback lets a member given by href be filled in later through its setter.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
	public partial class StructureEncoderDecoder : EncoderDecoder
	{
		/// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
		/// </exception>
		public override void  startElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
		{
			java.lang.Class theClass = context.peekCurrentClass();
			StructureContext structContext = new StructureContext();
			structContext._isNull = context.isNullValue(attributes);
			try
			{
				// Needs an accessible no-argument constructor; any failure is reported as a
				// ParserException naming the class.
				structContext._structureObject = theClass.newInstance();
			}
			catch (System.Exception e)
			{
				throw new com.quavanex.catjsystem.catjsyxmlparser.ParserException("Cannot instantiate " + theClass.getName() + " " + e.Message);
			}
			// Pushed so that members decoded inside this element can reach the object; endElement
			// pops it, so start and end calls must pair.
			context.pushArrayOrStructureContext(structContext);
		}

		/// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
		/// </exception>
		public override void  endElement(System.String uri, System.String localName, IDecodingContext context)
		{
			StructureContext structContext = (StructureContext) context.popArrayOrStructureContext();
			context.setCurrentObject(structContext._isNull?null:structContext._structureObject);
		}


		/// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
		/// </exception>
		public override void  characters(char[] ch, int start, int length)
		{
			// Text placed directly inside a structure element is ignored.
			return ;
		}

		/// <seealso cref="com.quavanex.catjwsinfra.transport.soap.ISoapResolveCallback">
		/// </seealso>
		private class ResolveCallback : ISoapResolveCallback
		{
			public ResolveCallback(StructureContext iStructureContext, java.lang.reflect.Method setter)
			{
				_structureContext = iStructureContext;
				_setter = setter;
			}
			
			private StructureContext _structureContext;
			private java.lang.reflect.Method _setter;

			/// <summary> Assigns the value referenced by an href through the remembered setter. </summary>
			public virtual void resolve(System.Object value)
			{
				// Invokes the remembered setter with the resolved value on the structure object
				// saved in the context.
				_setter.invoke(_structureContext._structureObject, new System.Object[]{value});
			}
		}

		private class StructureContext
		{
			public StructureContext()
			{
			}

            public System.Object _structureObject;
            public bool _isNull;
            public java.lang.reflect.Method _getter;
            public java.lang.reflect.Method _setter;
            public java.lang.Class _returnClass;
            public System.String _globalId;
            public System.String _hrefId;
        }

		private static CATTrace _trace = CATTrace.getTrace(typeof(StructureEncoderDecoder)); //Logger instance
	}
}
