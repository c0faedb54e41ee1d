/*
 * Declares a server-side request: it reports content type, length and URI, lets type and length be
 * reset, exposes input and output streams and can send an error status.
 */
using com.ms.vjsharp.cor;
using java.io;

namespace com.quavanex.catjwsinfra
{
	[JavaInterface]
	public interface IWsRequest
	{
		string getContentType();

		int getContentLength();

		string getRequestURI();

		void setContentType(string iContentType);

		void setContentLength(int iContentLength);

		[JavaThrownExceptions("1;java/io/IOException;")]
		InputStream getInput();

		[JavaThrownExceptions("1;java/io/IOException;")]
		OutputStream getOutput();

		[JavaThrownExceptions("1;java/io/IOException;")]
		void sendError(int iStatus);
	}
}
