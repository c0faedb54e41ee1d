// using directives

using System;
using System.Collections;
using System.IO;
using System.Security.Cryptography;
using System.Xml;
using TEACryptoServices;

namespace MapAttributes
{

class MapAttributes
{

private static ArrayList attributes = new ArrayList();
private static ArrayList instanceAttributes = new ArrayList();

public static int Main(String[] args)
{
	// vars
	String file = "";
	String instanceFile = "";
	// The key prompt is shown only when the tool was started without arguments.
	Boolean readKey = false;

	// check for command-line arguments
	if (args.Length == 0)
		readKey = true;

	// build string fom all arguments
	foreach (String arg in args)
		file = file + " " + arg;
	file = file.Trim();

	if (file == "-?" || file == "/?" || file == "?")
	{
		displayHelp();
		exit(readKey);
		return 0;
	}

	// check to see if we got a filename
	if (file == "")
	{
		// ask for a filename until we get something
		do
		{
			Console.Clear();
			Console.Write("Enter reference file name: ");
			file = Console.ReadLine();
			Console.WriteLine();
		}
		while (file == "");
	}

	// parse the reference file
	if (!parse(file))
	{
		printError("Could not open reference file");
		exit(readKey);
		return 1;
	}

	// parse the instance file
	instanceFile = getInstanceFile(file, false);
	// The hyphen form is tried first and the underscore form only if that file cannot be opened.
	if (!parse(instanceFile))
	{
		// try underscore
		instanceFile = getInstanceFile(file, true);
		if (!parse(instanceFile))
			printError("Could not open instance file");
	}

	printAttributes();		
	exit(readKey);
	return 0;
}

private static String getInstanceFile(String file, Boolean underscore)
{
	// take the /PATH/model.v4 file in
	// and return /PATH/Instance_model.v4

	String path = file.Remove(file.LastIndexOfAny(new char[] { '\\', '/' }) + 1);
	// With no backslash, LastIndexOf gives -1, so the path is empty and the name is the whole
	// string.
	String name = file.Remove(0, file.LastIndexOfAny(new char[] { '\\', '/' }) + 1);

	if (underscore)
		name = "Instance_" + name;
	else
		name = "Instance-" + name;

	return path + name;
}

private static Boolean parse(String file)
{
	// holds top-level package name
	String package = "";
	String val = "";

	// if this is an instance file, get all attributes
	Boolean instance = false;
	// The file name decides the mode. Instance files keep every attribute, while the reference
	// file keeps only the three prefixes below.
	if (file.Remove(0, file.LastIndexOfAny(new char[] { '\\', '/' }) + 1).StartsWith("Instance-") ||
		file.Remove(0, file.LastIndexOfAny(new char[] { '\\', '/' }) + 1).StartsWith("Instance_"))
		instance = true;

	// open the XML file
	try
	{
		FileStream fs = null;
		try
		{
			fs = new FileStream(file, FileMode.Open);
		}
		catch (Exception)
		{
			return false;
		}

		TEACryptoServiceProvider teaService = new TEACryptoServiceProvider();
		teaService.Padding = PaddingMode.Zeros;
		ICryptoTransform decryptor = teaService.CreateDecryptor();
		byte[] header = new byte[teaService.HeaderLength];
		fs.Read(header, 0, teaService.HeaderLength);

		// check for valid header
		Boolean valid = true;
		for (ushort i = 0; i < teaService.HeaderLength; i++)
			if (header[i] != teaService.GetTEAHeader()[i])
				{ valid = false; break; }

		// open crypto stream if valid
		CryptoStream cryptStream = null;
		if (valid)
		{
			// Encrypted files carry a header and a description block before the cipher text, so
			// decryption must start after both.
			fs.Position = teaService.HeaderLength + teaService.DescriptionLength;
			cryptStream = new CryptoStream(fs, decryptor, CryptoStreamMode.Read);
		}

		// read XML file
		XmlReaderSettings settings = new XmlReaderSettings();
		settings.CheckCharacters = true;
		settings.CloseInput = true;
		settings.ConformanceLevel = ConformanceLevel.Document;

		XmlReader xmlr = null;
		if (cryptStream != null)
			xmlr = XmlReader.Create(cryptStream, settings);
		else
		{
			// Reading the header moved the stream forward, so a file without the header is rewound
			// and read as plain XML from its first byte.
			fs.Position = 0;
			xmlr = XmlReader.Create(fs, settings);
		}

		// Skip already moves to the next node: that node is read as it is, so that a sibling
		// written without whitespace before it is not stepped over.
		Boolean skipped = false;
		while (skipped ? !xmlr.EOF : xmlr.Read())
		{
			skipped = false;
			if (xmlr.NodeType == XmlNodeType.Element)
			{
				// get the toplevel package
				if (xmlr.Name == "Package" && xmlr.Depth == 1)
				{
					package = xmlr.GetAttribute("Name");
					package = package.Remove(package.IndexOf('.') + 1);
					// The reader moves onto the first Instance, so the checks below handle it in
					// this same pass.
					xmlr.ReadToDescendant("Instance");
				}

				// skip _Clink_ instances
				if (xmlr.Name == "Instance")
				{
					// Skip jumps past the whole _Clink_ instance, including its attributes.
					if (xmlr.GetAttribute("Name").StartsWith("_Clink_"))
					{
						xmlr.Skip();
						skipped = true;
					}

					else
						xmlr.ReadToDescendant("Attribute");
				}

				// get attribute value
				if (xmlr.Name == "Attribute")
				{
					val = xmlr.GetAttribute("Name");

					if (instance || (
						val.StartsWith("PART_LIST.") ||
						val.StartsWith("CATIA_MODEL.") ||
						val.StartsWith("DOCUMENT.")))
					{
						// The package prefix runs up to and including its first dot. For example,
						// package "Car.Body" gives "Car." and stored value "Car.PART_LIST.Mass". A
						// package name without a dot gives an empty prefix.
						val = package + val;

						if (instance)
						{
							if (!instanceAttributes.Contains(val))
								instanceAttributes.Add(val);
						}
						else
						{
							// Contains keeps each name only once across all packages.
							if (!attributes.Contains(val))
								attributes.Add(val);
						}
					}
					// Skip moves past the attribute's subtree so nested nodes are not read as
					// elements.
					xmlr.Skip();
					skipped = true;
				}
			}

			else if (xmlr.NodeType == XmlNodeType.EndElement &&
				xmlr.Name == "Package" && xmlr.Depth == 0)
			{
				// Sorting happens when the root Package element closes, so the lists are ordered
				// before they are printed.
				if (instance)
				{
					instanceAttributes.TrimToSize();
					instanceAttributes.Sort();
				}
				else
				{
					attributes.TrimToSize();
					attributes.Sort();
				}
			}
		}

		if (cryptStream != null)
			cryptStream.Close();
		fs.Close();
	}
	catch (XmlException)
	{
		printError("Unknown exception parsing XML file");
	}

	// An XML error is printed, but the file still counts as opened, so Main goes on.
	return true;
}

private static void printAttributes()
{
	Console.WriteLine();
	printHeading("Attributes in reference file:");
	foreach (String attribute in attributes)
		Console.WriteLine(attribute);

	Console.WriteLine();
	printHeading("Attributes in instance file:");
	foreach (String attribute in instanceAttributes)
	{
		// This drops everything up to the first dot. "Car.PART_LIST.Mass" prints as
		// "PART_LIST.Mass". With an empty package prefix, it drops the first segment of the
		// attribute name instead.
		String val = attribute.Remove(0, attribute.IndexOf('.') + 1);
		Console.WriteLine(val);
	}
}

private static void printError(String error)
{
	Console.ForegroundColor = ConsoleColor.Red;
	Console.WriteLine("Error: " + error);
	Console.ResetColor();
}

private static void printHeading(String text)
{
	Console.ForegroundColor = ConsoleColor.White;
	Console.WriteLine(text);
	Console.ResetColor();
}

private static void displayHelp()
{
	Console.WriteLine("Displays information about attributes in a V4 XML file.\n");
	Console.WriteLine("MapAttributes [filename]\n");
	Console.WriteLine("\tfilename\tName of the V4 XML file to parse");
}

private static void exit(Boolean readKey)
{
	// check if we should ask for a key before exiting
	if (readKey)
	{
		Console.WriteLine("\nPress any key to exit...");
		Console.ReadKey();
	}
}

} // class MapAttributes

} // namespace MapAttributes
