/*
 * Runs scripts read from a byte stream, with a Recorder's methods offered as script functions. The
 * tests check comments, variables, braces, the writer's quoting and the error for an unknown
 * function.
 */
using com.quavanex.catjsystem.catjsyscriptengine;
using Xunit;

namespace CATJSyScriptEngine.Tests
{
    public class ScriptTests
    {
        public class Recorder
        {
            public string Last;
            public string greet(string name) { return "hi " + name; }
            public void keep(string value) { Last = value; }
        }

        private static Recorder Run(string script)
        {
            var recorder = new Recorder();
            var interpretor = new CATScriptInterpretor(new java.io.ByteArrayInputStream(com.ms.vjsharp.lang.StringImpl.getBytes(script)));
            interpretor.addFunctionsProvider(recorder);
            interpretor.run();
            return recorder;
        }

        [Fact]
        public void ScriptCallsProviderFunctionsWithVariables()
        {
            // greet("bob") gives "hi bob", a + 1 appends the number as text to give "hi bob1", and
            // keep stores that in Last.
            Assert.Equal("hi bob1", Run("# a comment\nvar a = greet(\"bob\");\nkeep(a + 1);\n").Last);
        }

        [Fact]
        public void WrittenCallReadsBackTheSameString()
        {
            var output = new java.io.ByteArrayOutputStream();
            var writer = new CATScriptWriter(output);
            // The argument holds quotes, a tab and a newline, so the written call reads back only
            // if the writer escapes each one and the interpreter undoes it.
            writer.writeFunction("keep", new object[] { "say \"x\"\tand\nmore" });
            Assert.Equal("say \"x\"\tand\nmore", Run(com.ms.vjsharp.lang.StringImpl.createString(output.toByteArray())).Last);
        }

        [Fact]
        public void BlockInBracesRuns()
        {
            Assert.Equal("in", Run("{\n  keep(\"in\");\n}\n").Last);
        }

        [Fact]
        public void UnknownFunctionIsAnError()
        {
            var error = Assert.Throws<CATScriptError>(() => Run("nothere(1);\n"));
            Assert.Equal(CATScriptError.RC_FUNCTION_NOT_FOUND, error.getCode());
        }
    }
}
