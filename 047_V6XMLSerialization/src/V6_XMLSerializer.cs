using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;

namespace V6_XMLSerialization
{
    /// <summary>
    /// One instance keeps no state, so the same object can serve any number of types and files.
    /// </summary>
    public class V6_XMLSerializer
    {
        // Publicly callable methods

        public void WriteType<T>(T t, string filename)
        {
            DoXMLSerializationOfType<T>(t, filename);
        }

        public T ReadType<T>(string filename)
        {
            return DoXMLDeSerializationOfType<T>(filename);
        }

        /// <summary>
        /// The schema argument is the location of an XSD file, not its text.
        /// </summary>
        public T ReadTypeWithValidation<T>(string filename, string schema)
        {
            return DoXMLDeSerializationOfTypeWithValidation<T>(filename, schema);
        }

        public void ValidateType(string filename, string schema)
        {
            DoValidateType(filename, schema);
        }

        // Privately callable methods

        void DoXMLSerializationOfType<T>(T t, string filename)
        {
            XmlSerializer SerObj = new XmlSerializer(typeof(T));
            // Create the Serializer, crucial!

            XmlWriter FileWriter = XmlWriter.Create(filename);
            //Create XmlWriter to stream the serialized
            // file to disk

            SerObj.Serialize(FileWriter, t);
            // Ask XmlSerializer to serialize all known types recursively

            FileWriter.Close();
            // Don't forget to close the file we have created
        }

        // Deserialize the Object t fully
        T DoXMLDeSerializationOfType<T>(string filename)
        {
            XmlSerializer SerObj = new XmlSerializer(typeof(T));
            // Create the deserializer, can be chosen freely!

            XmlReader FileReader = XmlReader.Create(filename);
            // Create the XmlReader as data source

            T t = default(T);
            // This creates the correct "nulled" value 
            // because T's type is unconstrained it may be a value type

            if (SerObj.CanDeserialize(FileReader))
            {
                // If the root element does not match what T expects, this is skipped and
                // default(T) is returned, which is null for reference types and zero for value
                // types, rather than an exception.
                t = (T)SerObj.Deserialize(FileReader);
                // Perform deserialization which recursively deserializes
                // all known types
            }

            FileReader.Close();
            // Don't forget to close the file we opened for reading!

            return t;
        }

        // Deserialize the Object t fully
        T DoXMLDeSerializationOfTypeWithValidation<T>(string filename, string schema)
        {
            XmlReader FileReader = DoCreateValidatingXMLReader(filename, schema);

            XmlSerializer SerObj = new XmlSerializer(typeof(T));
            // Create the deserializer, can be chosen freely!

            T t = default(T);
            // This creates the correct "nulled" value 
            // because T's type is unconstrained it may be a value type

            if (SerObj.CanDeserialize(FileReader))
            {
                // Validation runs while the serializer pulls nodes, so errors are printed during
                // deserialization rather than beforehand, and reading goes on after an error
                // because a handler is attached.
                t = (T)SerObj.Deserialize(FileReader); 
                // Perform deserialization which recursively deserializes
                // all known types
            }

            FileReader.Close();
            // Don't forget to close the file we opened for reading!

            return t;
        }

        void DoValidateType(string filename, string schema)
        {
            XmlReader FileReader = DoCreateValidatingXMLReader(filename, schema);

            // Reading to the end is what drives validation; each schema error or warning is
            // reported through ValidationCallBack as the reader passes it, so stopping early
            // leaves the rest of the file unchecked.
            do { } while (FileReader.Read()); // Validatin occurs here!

            FileReader.Close();
        }

        XmlReader DoCreateValidatingXMLReader(string filename, string schema)
        {
            // Prepare the XMLSchemaSet for use during XML reading
            XmlSchemaSet SchemaObject = new XmlSchemaSet();
            // The schema is added with a null target namespace, which is then taken from the
            // schema's own targetNamespace.
            SchemaObject.Add(null, schema); // null accessor means to build a default NamespaceURI (empty/null on file root node)

            // Prepair the XmlReaderSettings object for use during reading to activate validation
            XmlReaderSettings SchemaReaderSettings = new XmlReaderSettings();
            SchemaReaderSettings.ValidationType = ValidationType.Schema;

            SchemaReaderSettings.Schemas = SchemaObject;
            // With a handler attached, schema errors and warnings are reported here and do not
            // throw, so invalid input can still be loaded or fully read.
            SchemaReaderSettings.ValidationEventHandler += new ValidationEventHandler(ValidationCallBack);

            // Now we can construct the special XML File reader
            return XmlReader.Create(filename, SchemaReaderSettings);
        }

        static void ValidationCallBack(object sender, ValidationEventArgs e)
        {
            System.Console.WriteLine(" ");
            System.Console.WriteLine("XML-Validation:");

            if (e.Severity == XmlSeverityType.Error) { System.Console.WriteLine("  Fatal Error"); }
            else if (e.Severity == XmlSeverityType.Warning) { System.Console.WriteLine("  Warning"); }

            // Both error and warning events can carry a position, and the line and column come
            // from the event's exception.
            System.Console.WriteLine("  Line: {0}, Col: {1})", e.Exception.LineNumber.ToString(), e.Exception.LinePosition.ToString());
            System.Console.WriteLine("  Desc: {0}", e.Message);
        }
    }
}
