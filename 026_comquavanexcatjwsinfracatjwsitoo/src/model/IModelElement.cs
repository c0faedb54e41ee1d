using System;
using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	
	/// <summary> This interface defines the root type for the model elements.
	/// In particular, it
	/// <ul>
	/// <li> defines a <code>QName</code> as an identifier for the model element
	/// <li> defines a <code>javadoc documentation</code> for the model elements
	/// <li> defines an <code>additional documentation</code> for the model elements
	/// </ul>
	/// </summary>
	public interface IModelElement
	{
		
		/// <summary>* Constants for caa2Level</summary>
		
		/// <summary>Value for the <code>caa2Level</code> property of the model elements: <code>CAA_L0</code> </summary>
		
		
		/// <summary>Value for the <code>caa2Level</code> property of the model elements: <code>CAA_L1</code> </summary>
		
		
		/// <summary>Value for the <code>caa2Level</code> property of the model elements: <code>CAA_INTERNAL</code> </summary>
		
		
		/// <summary>* Javadoc Tags </summary>


		
		/// <summary>* Getters:
		/// *
		/// Returns the qualified name of the element <br>
		/// 
		/// Note :<br>
		/// The Iname method has been created starting from the Qname :<br>
		/// <li>the part which is before the '#' symbol in the Qname,
		/// returned by the <code>getPackageName()</code> method, is replaced by
		/// '.'.
		/// 
		/// Example :<br>
		/// <li><code>hello.world#null</code> becomes <code>hello.world</code>.
		/// <li><code>hello.world#Methode</code> becomes
		/// <code>hello.world.Methode</code>.
		/// </summary>
		
		QName getName();
      
        
		/// <summary> Returns the docBookDocumentation of the element
		/// </summary>
		System.String getDocumentation();
		
        /// <summary> Returns the docBookDocumentation of the element
        /// </summary> 
        java.util.List getAdditionalDocumentation();
        
        /// <summary>* Returns the types used by this element.
		/// *
		/// 
		/// The types should be those directly associated to this modelElement
		/// the type of the parameters, the types of the fields when this is
		/// a struct, the return type of the methods.
		/// 
		/// </summary>
		
		java.util.Set getTypes();

        /// <summary>* Returns the types directly referenced by this element.
        /// </summary>
        java.util.Set getDirectTypes();
        
        
        // -------------
        // IModelExtension
        // -------------
        
        
        /// <summary>* Gets a model extension eventually associated to this model element.
		/// *
		/// </summary>
		/// <param name="identifier">the identifier of the extension
		/// </param>
		/// <returns> the modelExtension
		/// 
		/// </returns>
		
		IModelExtension getExtension(System.String identifier);
		
		/// <summary> Gets the registered extensions.
		/// 
		/// </summary>
		
		java.util.List getExtensions();
		
		/// <summary> Adds an extension
		/// 
		/// </summary>
		
		void  addExtension(System.String identifier, System.Object extension);
		
		/// <summary> Gets the caa2Level
		/// 
		/// </summary>
		
		int getCaaLevel();
	}
	public class IModelElement_Fields
	{
		public const int CAA_L0 = 0;
		public const int CAA_L1 = 1;
		public const int CAA_INTERNAL = - 1;
    	public const System.String CAA_TAG = "CAA2Level";
	}
}
