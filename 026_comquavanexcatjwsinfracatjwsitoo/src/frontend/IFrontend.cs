using System;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend
{
	
	/// <summary> This interface should be implemented by any Frontend</summary>
	public interface IFrontend
	{
		
		/// <summary> Tries to build the model that should be generated</summary>
		com.quavanex.catjwsinfra.catjwsitools.model.IModel parse(System.String[] inputs);
		
		/// <summary> Set options for extracting the "model" from the inputs</summary>
		void  setOptions(global::java.util.Map options);
	}
}
