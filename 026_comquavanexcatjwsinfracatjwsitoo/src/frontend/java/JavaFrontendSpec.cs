namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java
{
	/// <summary>
	/// Implementation of the FrontendSpec for the Java frontend. This is responsible for
	/// declaring to the MainParser of the existence and description of this Frontend.
	/// </summary>
	public class JavaFrontendSpec : FrontendSpec
	{
        /// <summary>
        /// These option names must match the keys compared in JavaFrontend.setOptions.
        /// </summary>
        public const string URL_OPTION = "-url";
        public const string SRC_OPTION = "-src";
        public const string AUTO_OPTION = "-auto";

        /// <summary>
        /// Constructor
        /// </summary>
        public JavaFrontendSpec() : base("com.quavanex.catjwsinfra.catjwsitools.frontend.java.JavaFrontend")
        {
            // The keys are the accepted options and the values are their help texts.
            _validOptions = new global::java.util.HashMap();
            _validOptions.put(URL_OPTION, "URL to be passed to the URLClassLoader which will load the inputs");
            _validOptions.put(SRC_OPTION, "directory when the source code for the classes to parse can be found");
            _validOptions.put(AUTO_OPTION, "{true|false} replace information parsed from source with automatically generated identifiers");
            _name = "java";
            _description = "Creates a web service model from compiled java classes";
	    }
	}
}
