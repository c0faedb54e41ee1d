// Example host: does the part of the framework's HTTP server (not in the repository) for the web-service
// servlets of 016, CATSOAPServlet at <context>/servicerouter and CATWSDLServlet at <context>/wsdl.
namespace WSHost
{
	using System.Collections.Generic;
	using System.Net;
	using com.quavanex.catjsystem;

	public static class Program
	{
		/// <summary>Serves the URL prefix given (default http://localhost:8080/ws/) until the process is stopped.</summary>
		public static void Main(string[] args)
		{
			string prefix = args.Length > 0 ? args[0] : "http://localhost:8080/ws/";
			System.Uri root = new System.Uri(prefix);
			CATSession session = new CATSession(com.quavanex.catjsystem.catjsyenv.CATEnvironment.getEnvironment("WSHost"));
			session.setProperty("HTTP.Server", root.Scheme + "://" + root.Authority);
			session.setProperty("HTTP.ContextPath", root.AbsolutePath.TrimEnd('/'));
			Dictionary<string, CATServlet> servlets = new Dictionary<string, CATServlet>
			{
				{ "servicerouter", new com.quavanex.catjwsinfra.CATSOAPServlet() },
				{ "wsdl", new com.quavanex.catjwsinfra.CATWSDLServlet() },
			};
			HttpListener listener = new HttpListener();
			listener.Prefixes.Add(prefix);
			listener.Start();
			System.Console.WriteLine("Serving " + prefix);
			while (true)
			{
				HttpListenerContext context = listener.GetContext();
				CATSession.setCurrentSession(session);
				try
				{
					serve(context, root.AbsolutePath, servlets, session);
					context.Response.Close();
				}
				catch (System.Exception e)
				{
					System.Console.Error.WriteLine(e);
					context.Response.Abort();
				}
			}
		}

		/// <summary>Hands the request to the servlet named by the first path segment below the context, with the rest as path info.</summary>
		private static void serve(HttpListenerContext context, string contextPath, Dictionary<string, CATServlet> servlets, CATSession session)
		{
			HttpListenerRequest request = context.Request;
			string path = request.Url.AbsolutePath.Substring(System.Math.Min(contextPath.Length, request.Url.AbsolutePath.Length)).TrimStart('/');
			int slash = path.IndexOf('/');
			CATServlet servlet;
			if (!servlets.TryGetValue(slash < 0 ? path : path.Substring(0, slash), out servlet))
			{
				context.Response.StatusCode = 404;
				return;
			}
			System.IO.MemoryStream body = new System.IO.MemoryStream();
			request.InputStream.CopyTo(body);
			java.io.ByteArrayOutputStream output = new java.io.ByteArrayOutputStream();
			CATServletRequest servletRequest = new CATServletRequest(request.HttpMethod, request.Url.PathAndQuery, request.ContentType, (int)request.ContentLength64,
				new java.io.ByteArrayInputStream((sbyte[])(System.Array)body.ToArray()), output);
			servlet.request(slash < 0 ? null : path.Substring(slash), session, servletRequest);
			context.Response.StatusCode = servletRequest.getStatus();
			if (servletRequest.getStatusMessage() != null)
				context.Response.StatusDescription = servletRequest.getStatusMessage();
			if (servletRequest.getContentType() != null)
				context.Response.ContentType = servletRequest.getContentType();
			byte[] bytes = (byte[])(System.Array)output.toByteArray();
			context.Response.OutputStream.Write(bytes, 0, bytes.Length);
		}
	}
}
