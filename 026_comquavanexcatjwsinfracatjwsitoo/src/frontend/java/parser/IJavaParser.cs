namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
	using global::java.io;
	
	/// <summary> The java parser interface</summary>
	public interface IJavaParser
	{
		/// <summary>
		/// Must be called before each CompilationUnit so parsing starts on the new input.
		/// </summary>
		void  ReInit(InputStream stream);
		
		/// <summary> </summary>
        void CompilationUnit(com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.ParserResult parserResult);
	}
}
