/*
 * Declares the two stream-opening operations, reading and writing a named file, for J# callers.
 */
namespace com.quavanex.catjsystem.catjsyodt
{
	
	using System;
	using com.ms.vjsharp.cor;

	[JavaInterface]
	public interface CATIFileAccess
	{
		[JavaThrownExceptions("1;java/io/FileNotFoundException;")]
		java.io.InputStream  readFile(System.String iFileName);
		
		[JavaThrownExceptions("1;java/io/IOException;")]
		java.io.OutputStream  writeFile(System.String iFileName);
	}
}
