namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
	using global::java.io;
	
	/// <summary> The java parser interface</summary>
	public interface IJavadocParser
	{
		/// <summary>
		/// Resets the parser onto a new reader; must precede each javadocComment call.
		/// </summary>
		void  ReInit(Reader reader);
		
		/// <summary> </summary>
		void  javadocComment(com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser.CommentResult result);
	}
}
