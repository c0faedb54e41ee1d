namespace com.quavanex.catjsystem.catjsyscriptengine
{
	// The member of CATScriptWriter that serializeFunction uses; it writes what CATScriptInterpretor
	// reads back.
	public partial class CATScriptWriter
	{
		/**
		 * an argument as the language writes it: null, numbers and booleans as they print,
		 * strings quoted (escaped with the special char in SCRIPT, with backslashes in JAVA,
		 * where a float also takes its 'f'); any other object as the string of its value
		 */
		private string serializeObj(object obj)
		{
			if(obj == null)
				return "null";
			if(obj is java.lang.Integer || obj is java.lang.Boolean || obj is int || obj is bool)
				return obj is bool ? ((bool)obj ? "true" : "false") : obj.ToString();
			if(obj is java.lang.Float || obj is float)
				return (obj is float ? java.lang.Float.toString((float)obj) : obj.ToString()) + (_language == JAVA ? "f" : "");
			string str = obj.ToString();
			if(_language == JAVA)
				return '"' + encode('\\', _stringEncoderTab, str) + '"';
			return serialize(str);
		}
	}
}
