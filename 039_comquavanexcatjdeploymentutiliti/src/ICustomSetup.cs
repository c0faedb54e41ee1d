/*
 * Contract for a setup step that takes an argument string, reports parameter names, parameter
 * values and file names, and writes a named file to a Writer.
 */
namespace com.quavanex.catjdeploymentutilities.catjdearchive
{
	
	
	using com.ms.vjsharp.cor;
	using System;
	
	[JavaInterface]
    public interface ICustomSetup
	{
		
		
		void  setArguments(System.String iArg);
		
		System.String[] getParameterNames();
		
		System.String[] getParameterValues();
		
		System.String[] getFileNames();
		
		[JavaThrownExceptions("1;java/io/IOException;")]
		void  generateFile(System.String iFileName, java.io.Writer iWriter);
	}
}
