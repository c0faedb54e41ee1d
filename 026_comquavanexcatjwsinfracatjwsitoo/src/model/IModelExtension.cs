using System;
using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	
	/// <summary> This interface represents a marker of extension for "IModelElement".
	/// 
	/// </summary>
	public interface IModelExtension
	{
		
		/// <summary>* Predefined constants identifying the same standard extensions provided by the Model.
		/// <br>
		/// 
		/// In particular the Model answers the following values for those extensions:
		/// <ul>
		/// <li> "wsdl" for the "WSDL_EXTENSION"
		/// <li> "schema" for the "SCHEMA_EXTENSION"
		/// <li> "uddi" for the "UDDI_EXTENSION"
		/// <li> "descriptor" for the "DESCRIPTOR_EXTENSION"
		/// <li> "cpp.header" for the "CPP_HEADER_EXTENSION"
		/// <li> "cpp.cpp" for the "CPP_CPP_EXTENSION"
		/// <li> "cpp.type" for the "CPP_TYPE_EXTENSION"
		/// <li> "com.type" for the "COM_TYPE_EXTENSION"
		/// <li> "jnitype" for the "JNI_TYPE_EXTENSION"
		/// </ul>
		/// </summary>
		
		
		
		
		
		
		



		/// <summary>* The identifier associated to this extension <br>
		/// 
		/// Its value should be one of the constants defined in this interface.
		/// 
		/// </summary>
		
		System.String getExtensionIdentifier();
		
		/// <summary>* The element on which this extension is registered. <br>
		/// 
		/// </summary>
		
		IModelElement getModelElement();
	}
	public class IModelExtension_Fields
	{
		public const System.String JAVA_TYPE_EXTENSION = "java.type";
		/// <summary>
		/// Extension identifiers are plain string keys passed to getExtension and addExtension, so
		/// changing a value breaks lookups of extensions already registered under the old one.
		/// </summary>
		public const System.String JAVA_V5LOCATION_EXTENSION = "java.v5location";
		public const System.String JAVA_FILE_EXTENSION = "java.file";
		/// <summary>
		/// The COM, JNI, C++ and test families keep a dotted prefix per target, e.g. "com.stub.h"
		/// and "com.stub.cpp" for the header and body of the same artefact.
		/// </summary>
		public const System.String COM_TYPE_EXTENSION = "com.type";
		public const System.String COM_INTERFACE_EXTENSION = "com.interface";
		public const System.String COM_TIE_EXTENSION = "com.tie";
		public const System.String COM_PROXYH_EXTENSION = "com.proxy.h";
		public const System.String COM_PROXYCPP_EXTENSION = "com.proxy.cpp";
		public const System.String COM_STUBH_EXTENSION = "com.stub.h";
		public const System.String COM_STUBCPP_EXTENSION = "com.stub.cpp";
		public const System.String COM_BEANH_EXTENSION = "com.bean.h";
		public const System.String COM_BEANCPP_EXTENSION = "com.bean.cpp";
        public const System.String COM_BEANARRAY_H_EXTENSION = "com.bean.array.h";
        public const System.String COM_BEANARRAY_CPP_EXTENSION = "com.bean.array.cpp";
		/// <summary>
		/// These four identifiers are plain words with no target prefix.
		/// </summary>
		public const System.String WSDL_EXTENSION = "wsdl";
		public const System.String SCHEMA_EXTENSION = "schema";
		public const System.String UDDI_EXTENSION = "uddi";
		public const System.String DESCRIPTOR_EXTENSION = "descriptor";
		public const System.String CPP_HEADER_EXTENSION = "cpp.header";
		public const System.String CPP_CPP_EXTENSION = "cpp.cpp";
		public const System.String CPP_TYPE_EXTENSION = "cpp.type";
		public const System.String CPP_TIE_EXTENSION = "cpp.tie";
		public const System.String JNI_PROXYH_EXTENSION = "jni.proxy.h";
		public const System.String JNI_PROXYCPP_EXTENSION = "jni.proxy.cpp";
		public const System.String JNI_STUBH_EXTENSION = "jni.stub.h";
		public const System.String JNI_STUBCPP_EXTENSION = "jni.stub.cpp";
		public const System.String JNI_STUBJAVA_EXTENSION = "jni.stub.java";
		public const System.String JNI_BEANH_EXTENSION = "jni.bean.h";
		public const System.String JNI_BEANCPP_EXTENSION = "jni.bean.cpp";
        public const System.String JNI_BEANARRAY_H_EXTENSION = "jni.bean.array.h";
        public const System.String JNI_BEANARRAY_CPP_EXTENSION = "jni.bean.array.cpp";
		/// <summary>
		/// This identifier is written as "jnitype" with no dot, unlike the other jni.* keys, so it
		/// must be used exactly as defined.
		/// </summary>
		public const System.String JNI_TYPE_EXTENSION = "jnitype";
		public const System.String TST_H_EXTENSION = "tst.h";
		public const System.String TST_CPP_EXTENSION = "tst.cpp";
		public const System.String TST_IMPLH_EXTENSION = "tst.impl.h";
		public const System.String TST_IMPLCPP_EXTENSION = "tst.impl.cpp";
        public const System.String TST_SHELL_EXTENSION = "tst.shell";
		/// <summary>
		/// Identifies the extension holding the caadoc documentation.
		/// </summary>
		public const System.String CAADOC_EXTENSION = "caadoc";
	}
}
