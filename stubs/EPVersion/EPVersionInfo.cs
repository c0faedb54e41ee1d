// Stand-in for EPVersion (the product version assembly): version, copyright and build date read from this
// assembly's own attributes and file.
using System;
using System.IO;
using System.Reflection;

[assembly: AssemblyVersion("1.0.0.0")]
[assembly: AssemblyCopyright("Copyright (c) SELVETO GmbH")]

namespace EPVersion
{
    public static class EPVersionInfo
    {
        static Version Version { get { return typeof(EPVersionInfo).Assembly.GetName().Version; } }

        static DateTime Built { get { return File.GetLastWriteTime(typeof(EPVersionInfo).Assembly.Location); } }

        public static string getMajorMinor()
        {
            return Version.Major + "." + Version.Minor;
        }

        public static string getRelease()
        {
            return Version.Build.ToString();
        }

        public static string getBuildInfo()
        {
            return Version.Revision.ToString();
        }

        public static string getCopyRight()
        {
            var a = (AssemblyCopyrightAttribute)Attribute.GetCustomAttribute(typeof(EPVersionInfo).Assembly, typeof(AssemblyCopyrightAttribute));
            return a != null ? a.Copyright : "";
        }

        public static string getDate()
        {
            return Built.ToString("yyyy-MM-dd");
        }

        public static string getTime()
        {
            return Built.ToString("HH:mm:ss");
        }
    }
}
