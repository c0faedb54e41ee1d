/*
 * Turns one Javadoc comment string into a CommentResult. parseComment wraps the text in a
 * StringReader, resets the parser held in _parser, and lets its javadocComment rule fill a new
 * result. Every call on one instance reuses that same parser object.
 */
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
	public class CommentModel
	{
		[JavaFlags(0x18)]
		public static readonly com.quavanex.catjsystem.CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(CommentModel));
		[JavaFlags(0)]
		public IJavadocParser _parser = new JavadocParser();
		[JavaFlags(0)]
		public bool _debugMode;
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/FrontendException;")]
		public virtual CommentResult parseComment(System.String javadocComment)
		{
			CommentResult result = null;
			try
			{
				if (_trace.isActivated())
					_trace.println("parseComment(" + javadocComment + ")");
				global::java.io.Reader reader = new global::java.io.StringReader(javadocComment);
				result = new CommentResult();
				// ReInit has to come before parsing, because the parser still holds the token
				// chain and lookahead history from the previous comment.
				_parser.ReInit(reader);
				_parser.javadocComment(result);
			}
			catch (ParseException pe)
			{
				// Parse failures are rethrown as FrontendException, with the full comment text in
				// the message and the ParseException as the cause.
				throw new com.quavanex.catjwsinfra.catjwsitools.frontend.FrontendException("JavaFrontend error: error during parsing of comment " + javadocComment, pe);
			}
			catch (System.Exception t)
			{
				ThrowableWrapper.wrapThrowable(t).printStackTrace();
				MainUtils.assert_(false);
			}
			return result;
		}
		
		[JavaThrownExceptions( "1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(0x408005)]
		public virtual System.Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[JavaFlags(0x408001)]
		public override System.String ToString()
		{
			return ObjectImpl.jloToString(this);
		}
	}
}
