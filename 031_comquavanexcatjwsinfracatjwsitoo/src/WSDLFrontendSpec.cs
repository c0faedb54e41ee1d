/*
 * Describes the "wsdl" frontend: the base constructor gets the fully qualified class name of the
 * frontend to use, and the constructor fills the inherited name, option table and description for
 * it.
 */
using System;
using com.quavanex.catjwsinfra.catjwsitools.frontend;
using com.quavanex.catjwsinfra.catjwsitools;

using global::java.util;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl
{
public class WSDLFrontendSpec : FrontendSpec
{
    public const String MAPPING_OPTION = "-mapping";
    public const String USER_OPTION = "-user";
    public const String PASSWORD_OPTION = "-password";

    public WSDLFrontendSpec() : base("com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl.WSDLFrontend")
    {
        _name = "wsdl";
        // A new map replaces any option table set by the base class; its keys are the three option
        // strings declared above and its values are their help texts.
        _validOptions = new HashMap();
        _validOptions.put(MAPPING_OPTION,
            "{namespace URI}java.package.name used to determine where to put the generated classes. " +
                "If omitted, a package name will be automatically generated from the declaration URI");

        _validOptions.put(USER_OPTION, "<username> if the connection requires HTTP authentication");
        // Holds the help text for the password option.
        _validOptions.put(PASSWORD_OPTION, "<cleartext password> of the user if the connection requires HTTP authentication");
        _description = "Creates a web service model from WSDL and XSD files";
    }

    /* (non-Javadoc)
	 * @see java.lang.Object#clone()
	 */

    public override Object MemberwiseClone()
    {
        com.ms.vjsharp.lang.ObjectImpl.clone(this);
        return base.MemberwiseClone();
    }

}
}
