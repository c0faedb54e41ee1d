/*
 * Converts attribute values that arrive as plain objects into typed values, mostly java.lang
 * wrappers and java.util.Date, and converts between java.util.Date and DateTime. instVal is the
 * central path: it reads the AttributeType from an AttributeDef, treats null or zero-length text
 * as empty, and either uses a default or dispatches to the getAttribute helpers. getTypeMapping
 * turns numeric data-type codes into those AttributeType values, isAttributeNameValid rejects a
 * fixed set of attribute names, and readAccess decides from a ModeClause whether access is read.
 * All members are static and keep no shared state.
 */
using System;

namespace com.quavanex.selveto.ipdutilities
{
   public class Utilities
   {
      /// <summary>
      /// The private constructor prevents instances, so only the static methods are used.
      /// </summary>
      private Utilities() { }


      /// <summary>
      /// Boolean.valueOf gives true only for "true" in any case, and the text is not trimmed, so "
      /// true" gives false; a null object throws when ToString is called, as in every getAttribute
      /// helper except getAttributeDate.
      /// </summary>
      public static bool getAttributeBoolean(Object anObject) =>
         java.lang.Boolean.valueOf(anObject.ToString()).booleanValue();

      public static double getAttributeDouble(Object anObject) =>
         getAttributeDoubleObject(anObject).doubleValue();

      /// <summary>
      /// Trims before parsing, so " 12 " gives 12, while "1.5" or "" throws NumberFormatException.
      /// </summary>
      public static int getAttributeInt(Object anObject) =>
         java.lang.Integer.parseInt(anObject.ToString().Trim());

      public static long getAttributeLong(Object anObject) =>
         java.lang.Long.parseLong(anObject.ToString().Trim());

      /// <summary>
      /// Every comma becomes a dot before parsing, so "3,5" gives 3.5, but "1,234,5" becomes
      /// "1.234.5" and throws.
      /// </summary>
      public static java.lang.Double getAttributeDoubleObject(Object anObject) =>
         java.lang.Double.valueOf(
            com.ms.vjsharp.lang.StringImpl.replace(
               anObject.ToString(), ',', '.'));

      /// <summary>
      /// Null or whitespace-only text comes back as "."; any other text is returned untrimmed.
      /// </summary>
      public static String getAttributeString(Object anObject) =>
         correctReplicaString(anObject.ToString());

      public static java.util.Date getAttributeDate(Object anObject)
      {
         // Only a DateTime is converted; a string, any other type, or null (the is test fails on
         // it) yields Date(0L), the Unix epoch.
         if (anObject is DateTime)
         {
            return getJavaDate((DateTime) anObject);
         }
         else
            return new java.util.Date(0L);
      }


      public static java.util.Date getJavaDate(DateTime iSharpDate)
      {
         // The java.util.Date constructor counts years from 1900 and months from 0, hence the
         // subtractions; the fields are read in the local time zone, milliseconds are dropped and
         // the DateTime Kind is ignored.
         return new java.util.Date(
            iSharpDate.Year - 1900,
            iSharpDate.Month - 1,
            iSharpDate.Day, iSharpDate.Hour,
            iSharpDate.Minute, iSharpDate.Second);
      }


      public static DateTime getSharpDate(java.util.Date iJavaDate)
      {
         // Reverses getJavaDate by adding back 1900 and 1, with getDate giving the day of the
         // month; the result has no Kind set, and a round trip keeps whole seconds only.
         return new DateTime(
            iJavaDate.getYear() + 1900,
            iJavaDate.getMonth() + 1, iJavaDate.getDate(),
            iJavaDate.getHours(), iJavaDate.getMinutes(),
            iJavaDate.getSeconds());
      }


      private static String correctReplicaString(String aValue)
      {
         // Null is tested first, so trim is never called on it; emptiness is then decided by the
         // length of the trimmed text.
         return (((aValue == null) ||
            (com.ms.vjsharp.lang.StringImpl.length(
               com.ms.vjsharp.lang.StringImpl.trim(aValue)) == 0)) ?
               (".") :
               (aValue));
      }


      public static bool isAttributeNameValid(String attributeName)
      {
         // Returns false for names that start with one of six prefixes or equal one of eight exact
         // names, and true otherwise; matching is case-sensitive, so "param1" is rejected while
         // "Param1" and "sortindex2" pass.
         return
            (((com.ms.vjsharp.lang.StringImpl.startsWith(
                  attributeName, "workarea_color")) ||
               (com.ms.vjsharp.lang.StringImpl.startsWith(
                  attributeName, "workarea_name")) ||
               (com.ms.vjsharp.lang.StringImpl.startsWith(
                  attributeName, "writechangeprotocol")) ||
               (com.ms.vjsharp.lang.StringImpl.startsWith(
                  attributeName, "validtime")) ||
               (com.ms.vjsharp.lang.StringImpl.startsWith(
                  attributeName, "haspg")) ||
               (com.ms.vjsharp.lang.StringImpl.startsWith(
                  attributeName, "param")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName,
                  "calctime_auto_update")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName, "recalc")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName, "freqrecalc")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName, "freqrecalccmpl")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName, "crparser")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName, "variantfilter")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName, "sortindex")) ||
               (com.ms.vjsharp.lang.StringImpl.equals(
                  attributeName, "rightvalue"))) ?
               (false) :
               (true));
      }


      public static com.quavanex.catjsystem.catjsyreplica.AttributeType
         getTypeMapping(Object ipdAttributeDataType)
      {
         // Codes are compared as text, so the int 16 and the string "16" match alike; any code not
         // listed, such as "4", gives null, which callers must handle.
         if (com.ms.vjsharp.lang.StringImpl.equals(
            ipdAttributeDataType.ToString(), "0"))
            return com.quavanex.catjsystem.catjsyreplica
               .AttributeType.String;
         else if (com.ms.vjsharp.lang.StringImpl.equals(
            ipdAttributeDataType.ToString(), "1"))
            return com.quavanex.catjsystem.catjsyreplica
               .AttributeType.Double;
         else if (com.ms.vjsharp.lang.StringImpl.equals(
            ipdAttributeDataType.ToString(), "2"))
            return com.quavanex.catjsystem.catjsyreplica
               .AttributeType.Integer;
         else if (com.ms.vjsharp.lang.StringImpl.equals(
            ipdAttributeDataType.ToString(), "3"))
            return com.quavanex.catjsystem.catjsyreplica
               .AttributeType.Boolean;
         else if (com.ms.vjsharp.lang.StringImpl.equals(
            ipdAttributeDataType.ToString(), "16"))
            return com.quavanex.catjsystem.catjsyreplica
               .AttributeType.Date;
         else if (com.ms.vjsharp.lang.StringImpl.equals(
            ipdAttributeDataType.ToString(), "17"))
            return com.quavanex.catjsystem.catjsyreplica
               .AttributeType.Binary;
         else
            return null;
      }


      public static Object instVal(
         com.quavanex.catjsystem.catjsyreplica.AttributeDef ad,
         Object ipdval)
      {
         Object val = null;
         // Only null or zero-length text counts as empty; whitespace does not, so "  " for a
         // String attribute reaches getAttributeString and becomes ".".
         bool isEmpty = ((ipdval == null) ||
            (com.ms.vjsharp.lang.StringImpl.length(ipdval.ToString()) ==
               0));
         com.quavanex.catjsystem.catjsyreplica.AttributeType
            aType = ad.getAttributeType();
         // The Boolean branch below turns empty input into false without calling
         // getAttributeBoolean.
         if ((com.quavanex.catjsystem.catjsyreplica
               .AttributeType.String == aType))
         {
            // Empty input gives an empty string, not the "." that getAttributeString returns for
            // blank text.
            if ((isEmpty))
               val = com.ms.vjsharp.lang.StringImpl.createString();
            else
               val = getAttributeString(ipdval);
         }
         else if ((com.quavanex.catjsystem.catjsyreplica
            .AttributeType.Boolean == aType))
            val = new java.lang.Boolean(!isEmpty && getAttributeBoolean(ipdval));
         else if ((com.quavanex.catjsystem.catjsyreplica
            .AttributeType.Integer == aType))
         {
            // Integer.valueOf does not trim, unlike getAttributeInt, so " 5" throws here; empty
            // input gives 0.
            if ((isEmpty))
               val = new java.lang.Integer(0);
            else
               val = java.lang.Integer.valueOf(ipdval.ToString());
         }
         else if ((com.quavanex.catjsystem.catjsyreplica
            .AttributeType.Double == aType))
         {
            // Applies the same comma-to-dot rule as getAttributeDoubleObject; empty input gives
            // 0.0.
            if ((isEmpty))
               val = new java.lang.Double(0.0);
            else
               val = java.lang.Double.valueOf(
                  com.ms.vjsharp.lang.StringImpl.replace(
                     ipdval.ToString(), ',', '.'));
         }
         else if ((com.quavanex.catjsystem.catjsyreplica
            .AttributeType.Date == aType))
         {
            // Empty input gives the epoch, and a non-DateTime value also ends at the epoch through
            // getAttributeDate.
            if ((isEmpty))
               val = new java.util.Date(0L);
            else
               val = getAttributeDate(ipdval);
         }
         // Binary, or a null or unknown type, matches no branch and returns null.
         return val;
      }


      public static bool readAccess(
         com.quavanex.pprgenericws.ModeClause mode)
      {
         // Returns false only for a present, non-empty clause that is not "read" in any case; a
         // null mode, a null clause or "" counts as read, so "READ" gives true and "write" gives
         // false.
         if ((mode != null) && (mode.getClause() != null) &&
            (com.ms.vjsharp.lang.StringImpl.length(mode.getClause()) !=
               0) && (!com.ms.vjsharp.lang.StringImpl.equalsIgnoreCase(
               mode.getClause(), "read")))
            return false;
         return true;
      }
   }
}
