/*
 * Interprets a script read one character at a time from an input stream. run primes a
 * one-character look-ahead, curChar, and then processes blocks until input ends. A block is an
 * optional pair of braces around instructions. Each instruction is a variable definition or
 * assignment, or an expression built from objects chained with '.' attribute reads and function
 * calls and joined with '+'. Provider instances and classes registered before run hold the
 * callable functions, and GetMethodAndArgs picks the public method that best fits a name and
 * argument list. All readers share the look-ahead and one scratch buffer, and any failure is
 * thrown as a CATScriptError.
 */
namespace com.quavanex.catjsystem.catjsyscriptengine
{
	public partial class CATScriptInterpretor
	{
		// input stream
		private java.io.InputStream _input;
		// function provider instances (their public methods are accessible as static functions)
		private java.util.Vector _functionProviders;
		// function provider classes (their public static methods are accessible as functions)
		private java.util.Vector _classFunctionProviders;
		// local variables
		private java.util.Hashtable _localVariables;
		/// <summary>
		/// Sentinel stored in place of null, because java.util.Hashtable rejects null values;
		/// readObjectsList uses it the same way and turns it back into null.
		/// </summary>
		private static object NULLVAL = new object();

		private object _typesConverter;

		private java.lang.StringBuffer _curLine;

		// look-ahead char
		private int curChar;
		// current line number
		private int lineNb;
		// current column number
		private int colNb;

		// buffer
		private java.lang.StringBuffer _buffer;

		private static string _staticFunctionPrefix = "$";
		// one char tags
		public static string COMMENT_LINE_TAG = "#";
		private static string BLANK_CHARSET = " \t";
		private static string SEPARATOR_CHARSET = ";,()";
		private static string NEWLINE_CHARSET = "\r\n";

		public CATScriptInterpretor(java.io.InputStream iScriptStream)
		{
			// Lines count from 1, and the column starts at 0 before the first character is read.
			lineNb = 1;
			colNb = 0;
			_input = iScriptStream;
			_functionProviders = new java.util.Vector();
			_classFunctionProviders = new java.util.Vector();
			_localVariables = new java.util.Hashtable();
			_typesConverter = this;
			_buffer = new java.lang.StringBuffer();
			_curLine = new java.lang.StringBuffer();

			// The interpreter registers itself as a provider, so its own public methods are always
			// available as functions.
			addFunctionsProvider(this);
		}

		public virtual void addStaticFunctionsProvider(java.lang.Class iClass)
		{
			// BEWARE: functions must be public and static
			_classFunctionProviders.addElement(iClass);
		}

		/**
		 * Add an instance where all public methods will be accessible as static functions.
		 */
		public virtual void addFunctionsProvider(object iProvider)
		{
			_functionProviders.addElement(iProvider);
		}

		/**
		 * Starts interpreting.
		 * Should be called once after all function providers were registered.
		 */
		public virtual void run()
		{
			// Loads the first look-ahead character; every reader tests curChar, so nothing can be
			// parsed before this call.
			nextChar();
			while(processBlock());
		}

		// read char without trailing empty space and update the reference char if the expected char was found
		private bool readChar(char c, string skip)
		{
			// A null skip set means no skipping, so the expected character must come right after
			// the previous token.
			if(skip != null)
				skipChars(skip);
			if(curChar != c)
				return false;
			nextChar();
			return true;
		}

		private void skipChars(string chars)
		{
			while(curChar>=0 && chars.IndexOf((char)curChar)>=0) nextChar();
		}

		private string readUntil(string chars)
		{
			// The shared _buffer is reset here, so the text of an earlier readUntil or readString
			// must already have been turned into a string.
			_buffer.setLength(0);
			while(curChar >= 0 && chars.IndexOf((char)curChar) < 0) {
				_buffer.append((char)curChar);
				nextChar();
			}
			// An empty read returns null, which callers take to mean that no word is present at
			// the current position.
			if(_buffer.length() == 0)
				return null;
			return _buffer.ToString();
		}

		/**
		 * read a block of 
		 * - model variable definition ($variablename = $variablename.operator(operand, operand);)
		 * - class function calls causing model variables creation ($variablename = firstword.operator(operand, operand)
		 * - object's methods call with object's variables as arguments (firstword.operator1(secondword.operator2(thirdword(operand))))
		 * - object's methods call with inline objects built with constructors and operators (cv.polygon(list("p1","p2","p1")))
		 */
		private bool processBlock()
		{
			if(curChar==-1)
				return false;
			// Braces are optional. Without them, instructions run until a '}' or the end of input,
			// and a stray '}' is reported as a syntax error.
			bool hasBrackets = readChar('{', BLANK_CHARSET+NEWLINE_CHARSET);
			while(processInstruction());
			// processInstruction stops on '}', so a matching brace must follow here, or a nested
			// "{...}" block goes unclosed.
			if(hasBrackets) {
				if (!readChar('}', BLANK_CHARSET+NEWLINE_CHARSET))
					error(CATScriptError.RC_SYNTAX_ERROR, "Closing bracket expected");
			}
			else if(curChar == '}')
				error(CATScriptError.RC_SYNTAX_ERROR, "Unexpected char");
			return true;
		}

		private bool processInstruction()
		{
			skipChars(BLANK_CHARSET+NEWLINE_CHARSET);
			if(curChar==-1 || curChar=='}')
				return false;
			// A word ends at a blank, a separator from ";,()" or a newline, so "a.b(1)" is read as
			// the word "a.b" and not as "a".
			string firstWord = readUntil(BLANK_CHARSET+SEPARATOR_CHARSET+NEWLINE_CHARSET);
			skipChars(BLANK_CHARSET);
			if(firstWord == null) {
				// A lone '{' starts a nested block; its result ends the loop in the caller only
				// when input ends at the start of that block.
				if(curChar == '{')
					return processBlock();
				if(readChar(';', BLANK_CHARSET))
					return true;
				error(CATScriptError.RC_SYNTAX_ERROR, "Unexpected char");
			}

			// line comment
			if(firstWord.StartsWith(COMMENT_LINE_TAG, System.StringComparison.Ordinal)) {
				// read till end of line
				readUntil(NEWLINE_CHARSET);
				return true;
			}

			// local variable definition
			if(firstWord.Equals("var") || curChar == '=') {
				bool defn;
				string varName = null;
				if(curChar == '=') {
					defn = false;
					varName = firstWord;
				}
				else {
					defn = true;
					// The name after "var" ends at a blank or separator but not at a newline.
					varName = readUntil(BLANK_CHARSET+SEPARATOR_CHARSET);
					if(varName == null)
						error(CATScriptError.RC_SYNTAX_ERROR, "Variable name is null.");
				}
				if(!readChar('=', BLANK_CHARSET))
					error(CATScriptError.RC_SYNTAX_ERROR, "'=' expected.");
				// A variable set to null is stored as NULLVAL, so it still counts as defined, and
				// a second "var" with that name fails.
				if(defn && _localVariables.get(varName) != null)
					error(CATScriptError.RC_SYNTAX_ERROR, "Variable [" + varName + "] already defined");
				object res = processExpression(null);
				_localVariables.put(varName, res != null ? res : NULLVAL);
				if(!readChar(';', BLANK_CHARSET))
					error(CATScriptError.RC_SYNTAX_ERROR, "';' expected.");
				return true;
			}

			if(firstWord.Equals("if")) {
				processIf();
				return true;
			}
			if(firstWord.Equals("for")) {
				processFor();
				return true;
			}
			// another type of instruction
			processObject(firstWord);
			skipChars(BLANK_CHARSET);
			if(readChar(';', BLANK_CHARSET))
				return true;
			error(CATScriptError.RC_SYNTAX_ERROR, "';' or '=' expected.");
			return true;
		}

		private void processIf()
		{
			java.lang.System.@out.println("- processIf");
		}
		private void processFor()
		{
			java.lang.System.@out.println("- processFor");
		}

		private object processExpression(string word)
		{
			// Operators apply from left to right with no precedence, so "a + b + c" is evaluated
			// as ((a + b) + c).
			object obj1 = processObject(word);
			while(true) {
				skipChars(BLANK_CHARSET);
				// Blanks before an operator were skipped just above, so the null skip set still
				// accepts "a + b".
				if(readChar('+', null))
					obj1 = processPlusOp(obj1, processObject(null));
				else if(readChar('-', null))
					obj1 = processMinusOp(obj1, processObject(null));
				else
					return obj1;
			}
		}

		private object processPlusOp(object obj1, object obj2)
		{
			if(obj1 == null)
				error(CATScriptError.RC_SYNTAX_ERROR, "First + operand is null.");
			// The first operand's type sets the result type, and the second operand is converted
			// to match it. Integer and Float give arithmetic sums, and a String gives
			// concatenation.
			if(obj1 is java.lang.Integer) {
				java.lang.Integer intObj2 = (java.lang.Integer)convert(obj2, java.lang.Class.FromType(typeof(java.lang.Integer)));
				if(intObj2 == null)
					error(CATScriptError.RC_SYNTAX_ERROR, "Second + operand can't be converted to Integer.");
				return new java.lang.Integer(((java.lang.Integer)obj1).intValue() + intObj2.intValue());
			}
			if(obj1 is java.lang.Float) {
				java.lang.Float floatObj2 = (java.lang.Float)convert(obj2, java.lang.Class.FromType(typeof(java.lang.Float)));
				if(floatObj2 == null)
					error(CATScriptError.RC_SYNTAX_ERROR, "Second + operand can't be converted to Float.");
				return new java.lang.Float(((java.lang.Float)obj1).floatValue() + floatObj2.floatValue());
			}
			if(obj1 is string) {
				string strObj2 = (string)convert(obj2, java.lang.Class.FromType(typeof(string)));
				// When the second operand converts to null, the text "null" is appended, so "a"
				// joined with a null operand gives "anull".
				return ((string)obj1) + (strObj2 ?? "null");
			}
			error(CATScriptError.RC_SYNTAX_ERROR, "Bad + operand type: [" + com.ms.vjsharp.lang.ObjectImpl.getClass(obj1).getName() + "].");
			return null;
		}

		private object processMinusOp(object obj1, object obj2)
		{
			return null;
		}

		/**
		 * sequence of objects evaluation and operators processing
		 * object ::= type [init] [operator]...
		 */
		private object processObject(string word)
		{
			// first object
			object curObj = readObject(word);
			// sub-sequence of objects evaluations connected by '.' operator
			while(readChar('.', null)) {
				// Each '.' step needs a non-null object to its left. A following '(' makes the
				// step a function call; otherwise it reads an attribute.
				if(curObj == null)
					error(CATScriptError.RC_SYNTAX_ERROR, "Null pointer exception.");
				word = readUntil(BLANK_CHARSET+SEPARATOR_CHARSET+NEWLINE_CHARSET);
				if(curChar == '(')
					curObj = processFunction(curObj, word);
				else
					curObj = processAttribute(curObj, word);
			}
			return curObj;
		}

		/**
		 * get an attribute value
		 */
		private object processAttribute(object obj, string attrName)
		{
			if(obj == null)
				error(CATScriptError.RC_SYNTAX_ERROR, "Null pointer exception.");
			try {
				java.lang.Class type = com.ms.vjsharp.lang.ObjectImpl.getClass(obj);
				// Arrays support only the attribute "length", which returns their size as an
				// Integer. For other objects a public field with that name is read by reflection.
				if(type.isArray()) {
					if(attrName.Equals("length"))
						return new java.lang.Integer(java.lang.reflect.Array.getLength(obj));
					error(CATScriptError.RC_FUNCTION_NOT_FOUND, "Attribute [" + attrName + "] does not exist for array types.");
				}
				java.lang.reflect.Field f = type.getField(attrName);
				return f.get(obj);
			}
			catch(java.lang.NoSuchFieldException e) {
				// rethrow always throws, wrapping the reflection exception in a CATScriptError
				// with code RC_APPLICATION_ERROR.
				rethrow("Attribute [" + attrName + "] not found on [" + com.ms.vjsharp.lang.ObjectImpl.getClass(obj).getName() + "]", e);
			}
			catch(java.lang.IllegalAccessException e) {
				rethrow("Attribute [" + attrName + "] not authorized on [" + com.ms.vjsharp.lang.ObjectImpl.getClass(obj).getName() + "]", e);
			}
			return null;
		}

		/**
		 * between brackets
		 */
		private object[] readObjectsList(char open, char close)
		{
			// Reads "(a, b, ...)". No comma is allowed before the first element, and a comma is
			// required before each later one, so "()" gives an empty array.
			if(!readChar(open, BLANK_CHARSET))
				error(CATScriptError.RC_SYNTAX_ERROR, "Opening bracket expected: " + open);

			java.util.Vector vs = new java.util.Vector();
			bool firstArg = true;
			while(true) {
				if(readChar(close, BLANK_CHARSET))
					break;
				if(firstArg)
					firstArg = false;
				else if(!readChar(',', BLANK_CHARSET))
					error(CATScriptError.RC_SYNTAX_ERROR, "',' or '" + close + "' expected");

				object val = processExpression(null);
				// Null values pass through the vector as NULLVAL and become null again in the
				// returned array.
				vs.addElement(val != null ? val : NULLVAL);
			}

			object[] array = new object[vs.size()];
			int n = vs.size();
			for(int i = 0; i<n;i++) {
				object el = vs.elementAt(i);
				array[i] = el != NULLVAL ? el : null;
			}
			return array;
		}

		/**
		 * double-quotes delimited strings
		 */
		private string readString()
		{
			// An unterminated string raises a syntax error at end of input.
			if(!readChar('"', BLANK_CHARSET))
				error(CATScriptError.RC_SYNTAX_ERROR, "String must be enclosed by double-quotes");
			_buffer.setLength(0);
			java.lang.StringBuffer sb = _buffer;
			// readString fills the same _buffer as readUntil, and the text is copied out by
			// ToString before the buffer can be reused.
			while(curChar != '"') {
				if(curChar < 0)
					error(CATScriptError.RC_SYNTAX_ERROR, "Closing double-quote expected");
				char c = (char)curChar;
				// accept quotes if escaped
				if(curChar == CATScriptWriter._specialChar) {
					nextChar();
					c = (char)curChar;
					for(int i=0;i<CATScriptWriter._stringEncoderTab.Length;i++)
						if(curChar == CATScriptWriter._stringEncoderTab[i][1]) {
							c = CATScriptWriter._stringEncoderTab[i][0];
							break;
						}
				}
				sb.append(c);
				nextChar();
			}
			// Consumes the closing double-quote.
			nextChar();
			return sb.ToString();
		}

		/**
		 * search one function following function name, expected parameters types, and searcher class
		 */
		public static object[] GetMethodAndArgs(object obj, string functionName, object[] args, bool lookForClassMethod)
		{
			// lookForClassMethod means obj is a Class and only static methods count; otherwise
			// methods of obj's own class are searched.
			java.lang.reflect.Method[] matches = null;
			if(lookForClassMethod)
				matches = ((java.lang.Class)obj).getMethods();
			else
				matches = com.ms.vjsharp.lang.ObjectImpl.getClass(obj).getMethods();
			int bestScore = int.MaxValue;
			object[] bestMethodAndArgs = null;
			for(int i = 0; i < matches.Length; i++) {
				if(!matches[i].getName().Equals(functionName))
					continue;
				if(lookForClassMethod) {
					if(!java.lang.reflect.Modifier.isStatic(matches[i].getModifiers()))
						continue;
				}
				java.lang.Class[] paramTypes = matches[i].getParameterTypes();
				// A method may have more parameters than there are arguments. The missing ones
				// stay null in convertedArgs, and each missing one costs 100 points.
				if(paramTypes.Length < args.Length)
					continue;

				bool convertOk = true;
				// Example: two arguments against a three-parameter method start at 100, and each
				// converted argument adds its conversion cost. The lowest score wins, and on a tie
				// the method found first is kept because the comparison is strict.
				int score = 100 * (paramTypes.Length - args.Length);
				object[] convertedArgs = new object[paramTypes.Length];
				for(int j = 0; j < args.Length; j++) {
					// A null argument is accepted for any parameter without a type check.
					if(args[j] == null)
						convertedArgs[j] = null;
					else {
						// Primitive parameters are matched through their wrapper class. A
						// primitive other than int, boolean, float or char gives null and rejects
						// this method.
						java.lang.Class c = getNonPrimitiveClass(paramTypes[j]);
						if(c == null) {
							convertOk = false;
							break;
						}

						// An argument that is already an instance adds no cost; any other argument
						// must convert to a non-null value, or the method is rejected.
						if(c.isInstance(args[j])) 
							convertedArgs[j] = args[j];
						else {
							// One-element array through which convert reports the cost of the
							// conversion it made.
							int[] costArray = new int[] { 0 };
							object convValue = convert(args[j], c, costArray);
							if(convValue == null) {
								convertOk = false;
								break;
							}
							convertedArgs[j] = convValue;
							score += costArray[0];
						}
					}
				}
				if(convertOk && score < bestScore) {
					bestScore = score;
					bestMethodAndArgs = new object[] {
						matches[i], convertedArgs
					};
				}
			}

			// Returns {Method, Object[] of converted arguments}, or null when no method fits the
			// name, argument count and types.
			return bestMethodAndArgs;
		}

		private static java.lang.Class getNonPrimitiveClass(java.lang.Class type)
		{
			if(type.isPrimitive()) {
				if(type == java.lang.Integer.TYPE)
					return java.lang.Class.FromType(typeof(java.lang.Integer));
				if(type == java.lang.Boolean.TYPE)
					return java.lang.Class.FromType(typeof(java.lang.Boolean));
				if(type == java.lang.Float.TYPE)
					return java.lang.Class.FromType(typeof(java.lang.Float));
				if(type == java.lang.Character.TYPE)
					return java.lang.Class.FromType(typeof(java.lang.Character));
			}
			else
				return type;
			// Reached only for primitive types without a wrapper mapping above.
			return null;
		}

		private static object convert(object obj, java.lang.Class type)
		{
			return convert(obj, type, null);
		}

		private void error(int type, string message)
		{
			// The position is saved before the rest of the line is read, so the error points where
			// the problem was found and not at the end of the line.
			int lineNbKw = lineNb;
			int colNbKw = colNb;
			// Consumes the rest of the line before _curLine is read into the error.
			readUntil(NEWLINE_CHARSET);
			throw new CATScriptError(type, message, lineNbKw, colNbKw, _curLine.ToString());
		}

		private void rethrow(string message, java.lang.Throwable th)
		{
			int lineNbKw = lineNb;
			int colNbKw = colNb;
			readUntil(NEWLINE_CHARSET);
			throw new CATScriptError(th, message, lineNbKw, colNbKw, _curLine.ToString());
		}

		private void dumpArgs(object[] args)
		{
			if(args == null) {
				java.lang.System.@out.println("NULL");
				return;
			}
			for(int i=0;i<args.Length;i++)
				java.lang.System.@out.println(" -" + i + ": " + (args[i] != null ? args[i].ToString() : "null") + (args[i]!=null?" (" + com.ms.vjsharp.lang.ObjectImpl.getClass(args[i]).getName() + ")":""));
		}
	}
}
