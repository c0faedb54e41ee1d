/*
 * Defines a closed set of aggregation kinds. Each instance is identified by one string, which
 * serves as both its display text and its XSD name. Every constructor call checks that name and
 * adds the instance to a shared static registry, so getAggregationTypeFromXsd can map a name back
 * to its instance by linear search.
 */
using System;
using java.util;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem.catjsyxmlparser;

namespace com.quavanex.pprgenericws.pprreplica
{
    public sealed class AggregationType
    {
        /// <summary>
        /// Declared before the instances, so it is already set when their constructors trace.
        /// </summary>
        private static com.quavanex.catjsystem.catjsymonitor.CATIMonitor mon = com.quavanex.catjsystem.catjsymonitor.CATMonitorInitializer.getMonitor(typeof(AggregationType));

        public static readonly AggregationType Composition = new AggregationType("Membership");

        public static readonly AggregationType Shared = new AggregationType("Shared");

        /// <summary>
        /// Has no initializer and is declared after the instances. The first constructor call
        /// therefore finds it null and creates it, and nothing resets it afterwards.
        /// </summary>
        private static java.util.Vector registeredAggregationTypes;

        private System.String type;

        private AggregationType(System.String type)
        {
            if (mon.isTracing(15))
                mon.traceText("AggregationType init " + type);

            this.type = type;
            if (registeredAggregationTypes == null)
                registeredAggregationTypes = new java.util.Vector();
            string xsdName = getXsdType();
            // A name is rejected if it is null or empty, or if Util.encodeValue would change it.
            if (xsdName == null || xsdName.Length == 0 || !StringImpl.equals(Util.encodeValue(xsdName), xsdName))
                throw new java.lang.RuntimeException("AggregationType error: " + xsdName + " is invalid");

            // A duplicate name throws, so each name maps to exactly one instance.
            if (getAggregationTypeFromXsd(xsdName) != null)
                throw new java.lang.RuntimeException("AggregationType error: " + xsdName + " already registered");

            registeredAggregationTypes.addElement(this);
        }

        public override System.String ToString()
        {
            return type;
        }

        public System.String getXsdType()
        {
            return type;
        }

        [com.ms.vjsharp.cor.JavaFlags(12)]
        public static AggregationType getAggregationTypeFromXsd(System.String xsd)
        {
            for (java.util.Enumeration e = registeredAggregationTypes.elements(); e.hasMoreElements(); )
            {
                AggregationType a = (AggregationType)e.nextElement();
                if (StringImpl.equals(a.getXsdType(), xsd))
                    return a;
            }

            return null;
        }

        [com.ms.vjsharp.cor.JavaFlags(4227077), com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public System.Object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
