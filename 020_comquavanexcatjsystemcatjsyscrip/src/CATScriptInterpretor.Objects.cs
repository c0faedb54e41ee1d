namespace com.quavanex.catjsystem.catjsyscriptengine
{
	// The members of CATScriptInterpretor that their callers in CATScriptInterpretor.cs use; they read
	// what CATScriptWriter writes.
	public partial class CATScriptInterpretor
	{
		// the script's characters, decoded with the default charset CATScriptWriter writes in
		private java.io.Reader _reader;

		// reads the next character of the script into curChar (-1 at the end), keeping the
		// position and the text of the current line for error messages
		private void nextChar()
		{
			if(_reader == null)
				_reader = new java.io.InputStreamReader(_input);
			curChar = _reader.read();
			if(curChar == '\n') {
				lineNb++;
				colNb = 0;
				_curLine.setLength(0);
			}
			else if(curChar >= 0) {
				colNb++;
				_curLine.append((char)curChar);
			}
		}

		/**
		 * first object of a sequence: a string, a number, null/true/false, a local variable,
		 * a function of the providers, or a class (its static methods);
		 * a word such as "a.b.c" is followed through its attributes, a last name before '(' is a call
		 */
		private object readObject(string word)
		{
			if(word == null) {
				skipChars(BLANK_CHARSET);
				if(curChar == '"')
					return readString();
				word = readUntil(BLANK_CHARSET+SEPARATOR_CHARSET+NEWLINE_CHARSET);
				if(word == null)
					error(CATScriptError.RC_SYNTAX_ERROR, "Object expected.");
			}
			int intVal;
			if(int.TryParse(word, System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture, out intVal))
				return new java.lang.Integer(intVal);
			float floatVal;
			if(char.IsDigit(word[word.Length-1]) && float.TryParse(word, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out floatVal))
				return new java.lang.Float(floatVal);
			if(word.Equals("null"))
				return null;
			if(word.Equals("true") || word.Equals("false"))
				return java.lang.Boolean.valueOf(word);

			string[] names = word.Split('.');
			object obj = null;
			int next = 1;
			object var = _localVariables.get(names[0]);
			if(var != null)
				obj = var != NULLVAL ? var : null;
			else if(names.Length == 1) {
				if(curChar != '(')
					error(CATScriptError.RC_SYNTAX_ERROR, "Variable [" + word + "] not defined.");
				return processFunction(null, word);
			}
			else {
				// the longest leading part of the word that names a class
				for(next = names.Length - 1; next > 0 && obj == null; next--) {
					try {
						obj = java.lang.Class.forName(string.Join(".", names, 0, next));
					}
					catch(System.Exception) {
					}
				}
				if(obj == null)
					error(CATScriptError.RC_TYPE_NOT_FOUND_ERROR, "Type or variable [" + word + "] not found.");
				next += 2;
			}
			for(; next < names.Length; next++) {
				if(next == names.Length - 1 && curChar == '(')
					obj = processFunction(obj, names[next]);
				else
					obj = processAttribute(obj, names[next]);
			}
			return obj;
		}

		/**
		 * calls a function with the arguments between brackets: a method of the object, a static
		 * method of a class, or (no object) a method of the function providers
		 */
		private object processFunction(object obj, string functionName)
		{
			object[] args = readObjectsList('(', ')');
			object target = obj;
			object[] methodAndArgs = null;
			if(obj == null) {
				for(int i = 0; i < _functionProviders.size() && methodAndArgs == null; i++) {
					target = _functionProviders.elementAt(i);
					methodAndArgs = GetMethodAndArgs(target, functionName, args, false);
				}
				for(int i = 0; i < _classFunctionProviders.size() && methodAndArgs == null; i++) {
					target = null;
					methodAndArgs = GetMethodAndArgs(_classFunctionProviders.elementAt(i), functionName, args, true);
				}
			}
			else if(obj is java.lang.Class) {
				target = null;
				methodAndArgs = GetMethodAndArgs(obj, functionName, args, true);
			}
			else
				methodAndArgs = GetMethodAndArgs(obj, functionName, args, false);
			if(methodAndArgs == null)
				error(CATScriptError.RC_FUNCTION_NOT_FOUND, "Function [" + functionName + "] not found.");
			try {
				return ((java.lang.reflect.Method)methodAndArgs[0]).invoke(target, (object[])methodAndArgs[1]);
			}
			catch(java.lang.reflect.InvocationTargetException e) {
				rethrow("Function [" + functionName + "] failed", e.getTargetException());
			}
			catch(java.lang.IllegalAccessException e) {
				rethrow("Function [" + functionName + "] not authorized", e);
			}
			return null;
		}

		/**
		 * converts a value to an Integer, Float, Boolean, Character or String; null when it cannot.
		 * The cost (when asked) ranks conversions: 1 between numbers, 5 from text, 10 to text.
		 */
		private static object convert(object obj, java.lang.Class type, int[] cost)
		{
			if(obj == null)
				return null;
			if(type.isInstance(obj))
				return obj;
			System.Type t = java.lang.Class.ToType(type);
			string str = obj as string;
			object result = null;
			int c = 0;
			try {
				if(t == typeof(string)) {
					result = obj.ToString();
					c = 10;
				}
				else if(t == typeof(java.lang.Integer)) {
					if(obj is java.lang.Float) { result = new java.lang.Integer(((java.lang.Float)obj).intValue()); c = 1; }
					else if(str != null) { result = new java.lang.Integer(java.lang.Integer.parseInt(str.Trim())); c = 5; }
				}
				else if(t == typeof(java.lang.Float)) {
					if(obj is java.lang.Integer) { result = new java.lang.Float(((java.lang.Integer)obj).intValue()); c = 1; }
					else if(str != null) { result = new java.lang.Float(str.Trim()); c = 5; }
				}
				else if(t == typeof(java.lang.Boolean)) {
					if(str != null && (str.Equals("true") || str.Equals("false"))) { result = java.lang.Boolean.valueOf(str); c = 5; }
				}
				else if(t == typeof(java.lang.Character)) {
					if(str != null && str.Length == 1) { result = new java.lang.Character(str[0]); c = 5; }
				}
			}
			catch(System.Exception) {
				result = null;
			}
			if(result != null && cost != null)
				cost[0] = c;
			return result;
		}
	}
}
