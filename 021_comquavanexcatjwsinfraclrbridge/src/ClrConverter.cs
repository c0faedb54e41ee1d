/*
 * Converts parameter values between CLR and Java representations, and emits the COM-style CLR
 * interface types that bridged calls use. The type initializer fills lookup tables keyed by
 * Java-side types, mapping each one to a static converter in each direction and to its CLR
 * counterpart; createConvertersForMethod adds bean types to these tables lazily. convertToJava and
 * buildFromJava pick a registered converter by reflection, fall back to element-wise array
 * handling, or pass the value through unchanged. javaTypeToCsType, javaInterfaceToCsInterface and
 * the two proxy builders emit interfaces into one shared dynamic module and cache them, and
 * ConvertToClrProxy wraps a Java object in a proxy of such a type.
 */
using System;
using System.Runtime.InteropServices;
using System.Reflection.Emit;
using System.Reflection;
using System.Collections;
using System.Globalization;
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.catjsystem.catjsydynamicproxy;

namespace com.quavanex.catjwsinfra.clrbridge
{
    /// <summary>
    /// All members are static and share the tables built by the type initializer. Conversion and
    /// type lookups are keyed by the Java-side System.Type, so callers must pass the Java parameter
    /// type, not the CLR one, as the key argument.
    /// </summary>
    public class ClrConverter
    {
        /// <summary>
        /// Shared trace channel for the messages printed when CLR interfaces, bean types and proxy
        /// types are defined.
        /// </summary>
        private static CATTrace _trace = CATTrace.getTrace("CppDispatcher");

        /// <summary>
        /// Java type to the static MethodInfo that turns a CLR value into that Java type. Built-in
        /// entries have the shape (clrValue, ref javaValue); bean entries added by
        /// createConverterForType point at GenericClrBean's (object, ref object) overloads.
        /// convertToJava invokes whichever it finds with a two-element argument array.
        /// </summary>
        private static Hashtable _javaTypeToConvertToMethod;
        /// <summary>
        /// Mirror of the table above for the Java to CLR direction; entries have the shape
        /// (javaValue, ref clrValue) and are added in pairs with the convert table, so both tables
        /// hold the same keys.
        /// </summary>
        private static Hashtable _javaTypeToBuildFromMethod;
        /// <summary>
        /// Types that are the same on both sides and are copied through without conversion. Only
        /// the keys are consulted: ContainsKey decides pass-through in convertToJava, buildFromJava
        /// and createConverterForType, and javaTypeToCsType returns such a type as its own CLR
        /// type.
        /// </summary>
        private static Hashtable _crossVmTypes;
        /// <summary>
        /// Cache from a Java interface to the COM-style CLR interface emitted for it by
        /// javaInterfaceToCsInterface, so each interface is defined in the dynamic module once.
        /// </summary>
        private static Hashtable _javaInterfaceToCsInterface;
        /// <summary>
        /// Cache of emitted proxy interfaces, shared by javaInterfaceToCsProxy and
        /// javaTypeToCsProxy; both look up and add by the Java type, so whichever builder runs
        /// first for a type defines its proxy.
        /// </summary>
        private static Hashtable _javaTypeToCsProxy;
        /// <summary>
        /// Java type to CLR type as it appears in emitted method signatures. It is seeded with
        /// dates, replicas and holders, and javaTypeToCsType adds beans, bean arrays and holders of
        /// beans on first use.
        /// </summary>
        private static Hashtable _javaTypeToCsType;

	    /// <summary>
	    /// GenericClrBean converters with the (object, ref object) signature, used as the generic
	    /// entries for bean and bean-holder types registered at run time.
	    /// </summary>
	    private static MethodInfo _convertToJavaType;
        private static MethodInfo _convertToJavaHolder;
        private static MethodInfo _buildFromJavaType;
        private static MethodInfo _buildFromJavaHolder;

        /// <summary>
        /// Has no body; the type initializer reads the by-ref GregorianCalendar type from this
        /// method's parameter instead of loading it by name.
        /// </summary>
        public static void GetGregorianCalendarByRefType(ref java.util.GregorianCalendar arg)
        {
        }

        /// <summary>
        /// Has no body; supplies the by-ref GregorianCalendar[] type to the type initializer
        /// through its parameter, in the same way as the method above.
        /// </summary>
        public static void GetGregorianCalendarArrayByRefType(ref java.util.GregorianCalendar[] arg)
        {
        }

        /// <summary>
        /// Runs once, before the first use of any static member; the field initializers at the
        /// bottom of the class, including the attribute masks, have already run by then. Every
        /// table and the dynamic module are created here. If a Type.GetType lookup returns null and
        /// that null is then used as a Hashtable key, Add throws and type initialization fails.
        /// </summary>
        static ClrConverter()
        {
            // Local Type handles for the scalar, array, by-ref and holder types; they serve only
            // as keys and signature arrays for the tables built below.
            System.Type objectType  = typeof(object);

            System.Type boolType    = typeof(bool);
            System.Type byteType    = typeof(sbyte);
            System.Type shortType   = typeof(Int16);
            System.Type intType     = typeof(Int32);
            System.Type longType    = typeof(Int64);
            System.Type floatType   = typeof(Single);
            System.Type doubleType  = typeof(Double);
            System.Type stringType  = typeof(String);
            System.Type dateType    = typeof(DateTime);
            System.Type jCalType    = typeof(java.util.GregorianCalendar);
            System.Type itfType     = typeof(IReplica);
            System.Type replicaClass= typeof(Replica);
            
            // Array counterparts of the scalar types above, used for the array holders and for the
            // cross-VM set.
            System.Type objectArrayType = typeof(object[]);
            System.Type boolArrayType   = typeof(bool[]);
            System.Type byteArrayType   = typeof(sbyte[]);
            System.Type shortArrayType  = typeof(Int16[]);
            System.Type intArrayType    = typeof(Int32[]);
            System.Type longArrayType   = typeof(Int64[]);
            System.Type floatArrayType  = typeof(Single[]);
            System.Type doubleArrayType = typeof(Double[]);
            System.Type stringArrayType = typeof(String[]);
            System.Type dateArrayType   = typeof(DateTime[]);
            System.Type jCalArrayType   = typeof(java.util.GregorianCalendar[]);

            // Reflection target for every GetMethod call below; all built-in converters are static
            // overloads on this class.
            System.Type classType = typeof(ClrConverter);

            // By-ref types are loaded by assembly-qualified name with a trailing "&", because the
            // ref parameters of the converter overloads can only be matched by passing by-ref
            // types to GetMethod.
            System.Type objectRefType       = Type.GetType("System.Object&,mscorlib");
            System.Type boolRefType         = Type.GetType("System.Boolean&,mscorlib");
            System.Type byteRefType         = Type.GetType("System.SByte&,mscorlib");
            System.Type shortRefType        = Type.GetType("System.Int16&,mscorlib");
            System.Type intRefType          = Type.GetType("System.Int32&,mscorlib");
            System.Type longRefType         = Type.GetType("System.Int64&,mscorlib");
            System.Type floatRefType        = Type.GetType("System.Single&,mscorlib");
            System.Type doubleRefType       = Type.GetType("System.Double&,mscorlib");
            System.Type stringRefType       = Type.GetType("System.String&,mscorlib");
            System.Type dateRefType         = Type.GetType("System.DateTime&,mscorlib");
            // The by-ref GregorianCalendar type comes from the parameter of an empty helper method
            // rather than from a name string.
            System.Type jCalRefType         = classType.GetMethod("GetGregorianCalendarByRefType").GetParameters()[0].ParameterType;
            System.Type itfRefType          = Type.GetType("com.quavanex.catjsystem.catjsyreplica.IReplica&,CATJSystem");
            System.Type rClassRefType       = Type.GetType("com.quavanex.catjsystem.catjsyreplica.Replica&,CATJSystem");
            System.Type objectArrayRefType  = Type.GetType("System.Object[]&,mscorlib");
            System.Type boolArrayRefType    = Type.GetType("System.Boolean[]&,mscorlib");
            System.Type byteArrayRefType    = Type.GetType("System.SByte[]&,mscorlib");
            System.Type shortArrayRefType   = Type.GetType("System.Int16[]&,mscorlib");
            System.Type intArrayRefType     = Type.GetType("System.Int32[]&,mscorlib");
            System.Type longArrayRefType    = Type.GetType("System.Int64[]&,mscorlib");
            System.Type floatArrayRefType   = Type.GetType("System.Single[]&,mscorlib");
            System.Type doubleArrayRefType  = Type.GetType("System.Double[]&,mscorlib");
            System.Type stringArrayRefType  = Type.GetType("System.String[]&,mscorlib");
            System.Type dateArrayRefType    = Type.GetType("System.DateTime[]&,mscorlib");
            // The array counterpart of the helper-parameter lookup used for the single
            // GregorianCalendar by-ref type.
            System.Type jCalArrayRefType    = classType.GetMethod("GetGregorianCalendarArrayByRefType").GetParameters()[0].ParameterType;
            
            // Holder types are loaded by name from the CATJWSIType assembly; the plain forms
            // become table keys, and the "&" forms below are the by-ref parameter types of the
            // ConvertToJavaHolder overloads.
            System.Type boolHolder      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.BooleanHolder,CATJWSIType");
            System.Type byteHolder      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ByteHolder,CATJWSIType");
            System.Type shortHolder     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ShortHolder,CATJWSIType");
            System.Type intHolder       = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.IntHolder,CATJWSIType");
            System.Type longHolder      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.LongHolder,CATJWSIType");
            System.Type floatHolder     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.FloatHolder,CATJWSIType");
            System.Type doubleHolder    = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.DoubleHolder,CATJWSIType");
            System.Type stringHolder    = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.StringHolder,CATJWSIType");
            System.Type jCalHolder      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.GregorianCalendarHolder,CATJWSIType");
            System.Type itfHolder       = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder,CATJWSIType");
            System.Type boolArrayHolder     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.BooleanArrayHolder,CATJWSIType");
            System.Type byteArrayHolder     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ByteArrayHolder,CATJWSIType");
            System.Type shortArrayHolder    = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ShortArrayHolder,CATJWSIType");
            System.Type intArrayHolder      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.IntArrayHolder,CATJWSIType");
            System.Type longArrayHolder     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.LongArrayHolder,CATJWSIType");
            System.Type floatArrayHolder    = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.FloatArrayHolder,CATJWSIType");
            System.Type doubleArrayHolder   = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.DoubleArrayHolder,CATJWSIType");
            System.Type stringArrayHolder   = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.StringArrayHolder,CATJWSIType");
            System.Type jCalArrayHolder     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.GregorianCalendarArrayHolder,CATJWSIType");
            // By-ref holder types, needed so that GetMethod can match the ref-holder second
            // parameter of each ConvertToJavaHolder overload.
            System.Type boolHolderRef       = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.BooleanHolder&,CATJWSIType");
            System.Type byteHolderRef       = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ByteHolder&,CATJWSIType");
            System.Type shortHolderRef      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ShortHolder&,CATJWSIType");
            System.Type intHolderRef        = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.IntHolder&,CATJWSIType");
            System.Type longHolderRef       = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.LongHolder&,CATJWSIType");
            System.Type floatHolderRef      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.FloatHolder&,CATJWSIType");
            System.Type doubleHolderRef     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.DoubleHolder&,CATJWSIType");
            System.Type stringHolderRef     = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.StringHolder&,CATJWSIType");
            System.Type jCalHolderRef       = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.GregorianCalendarHolder&,CATJWSIType");
            System.Type itfHolderRef        = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder&,CATJWSIType");
            System.Type boolArrayHolderRef  = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.BooleanArrayHolder&,CATJWSIType");
            System.Type byteArrayHolderRef  = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ByteArrayHolder&,CATJWSIType");
            System.Type shortArrayHolderRef = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.ShortArrayHolder&,CATJWSIType");
            System.Type intArrayHolderRef   = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.IntArrayHolder&,CATJWSIType");
            System.Type longArrayHolderRef  = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.LongArrayHolder&,CATJWSIType");
            System.Type floatArrayHolderRef = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.FloatArrayHolder&,CATJWSIType");
            System.Type doubleArrayHolderRef    = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.DoubleArrayHolder&,CATJWSIType");
            System.Type stringArrayHolderRef    = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.StringArrayHolder&,CATJWSIType");
            System.Type jCalArrayHolderRef      = Type.GetType("com.quavanex.catjwsinfra.catjwsitype.GregorianCalendarArrayHolder&,CATJWSIType");

            // Mapping Clr -> Java, ConvertToJavaType/ConvertToJavaHolder    
            _javaTypeToConvertToMethod = new Hashtable();
            // GetMethod with an exact Type array selects a single overload. For example, the
            // IntHolder key further down resolves to ConvertToJavaHolder(int, ref IntHolder),
            // because intHolderRef is the by-ref IntHolder type.
            _javaTypeToConvertToMethod.Add(jCalType, classType.GetMethod("ConvertToJavaType", new Type[] { dateType, jCalRefType}));
            // Replica is keyed by the concrete Java class, and its converter takes the IReplica
            // interface on the CLR side.
            _javaTypeToConvertToMethod.Add(replicaClass, classType.GetMethod("ConvertToJavaType", new Type[] { itfType, rClassRefType}));
            _javaTypeToConvertToMethod.Add(jCalArrayType, classType.GetMethod("ConvertToJavaType", new Type[] {dateArrayType, jCalArrayRefType}));
            // Every holder key resolves to the ConvertToJavaHolder overload whose second parameter
            // is that holder by reference; the holder is created there when the caller passes
            // null.
            _javaTypeToConvertToMethod.Add(boolHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { boolType, boolHolderRef}));
            _javaTypeToConvertToMethod.Add(byteHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { byteType, byteHolderRef}));
            _javaTypeToConvertToMethod.Add(shortHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] {shortType, shortHolderRef}));
            _javaTypeToConvertToMethod.Add(intHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { intType, intHolderRef}));
            _javaTypeToConvertToMethod.Add(longHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { longType, longHolderRef}));
            _javaTypeToConvertToMethod.Add(floatHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { floatType, floatHolderRef}));
            _javaTypeToConvertToMethod.Add(doubleHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { doubleType, doubleHolderRef}));
            _javaTypeToConvertToMethod.Add(stringHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { stringType, stringHolderRef}));
            _javaTypeToConvertToMethod.Add(jCalHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { dateType, jCalHolderRef}));
            _javaTypeToConvertToMethod.Add(itfHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { itfType, itfHolderRef}));
            _javaTypeToConvertToMethod.Add(boolArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { boolArrayType, boolArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(byteArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { byteArrayType, byteArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(shortArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { shortArrayType, shortArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(intArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { intArrayType, intArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(longArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { longArrayType, longArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(floatArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { floatArrayType, floatArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(doubleArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { doubleArrayType, doubleArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(stringArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { stringArrayType, stringArrayHolderRef}));
            _javaTypeToConvertToMethod.Add(jCalArrayHolder, classType.GetMethod("ConvertToJavaHolder", new Type[] { dateArrayType, jCalArrayHolderRef}));

            // Mapping Java -> Clr, BuildFromJavaType/BuildFromJavaHolder            
            _javaTypeToBuildFromMethod = new Hashtable();
            // Build entries take the Java value first and write the CLR value through a by-ref
            // second parameter; holders map back to by-ref scalars or arrays.
            _javaTypeToBuildFromMethod.Add(jCalType, classType.GetMethod("BuildFromJavaType", new Type[] { jCalType, dateRefType}));
            _javaTypeToBuildFromMethod.Add(replicaClass, classType.GetMethod("BuildFromJavaType", new Type[] { replicaClass, itfRefType}));
            _javaTypeToBuildFromMethod.Add(jCalArrayType, classType.GetMethod("BuildFromJavaType", new Type[] { jCalArrayType, dateArrayRefType}));
            _javaTypeToBuildFromMethod.Add(boolHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { boolHolder, boolRefType}));
            _javaTypeToBuildFromMethod.Add(byteHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { byteHolder, byteRefType}));
            _javaTypeToBuildFromMethod.Add(shortHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { shortHolder, shortRefType}));
            _javaTypeToBuildFromMethod.Add(intHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { intHolder, intRefType}));
            _javaTypeToBuildFromMethod.Add(longHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { longHolder, longRefType}));
            _javaTypeToBuildFromMethod.Add(floatHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { floatHolder, floatRefType}));
            _javaTypeToBuildFromMethod.Add(doubleHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { doubleHolder, doubleRefType}));
            _javaTypeToBuildFromMethod.Add(stringHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { stringHolder, stringRefType}));
            // A date holder unwraps to a by-ref DateTime through
            // BuildFromJavaHolder(GregorianCalendarHolder, ref DateTime).
            _javaTypeToBuildFromMethod.Add(jCalHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { jCalHolder, dateRefType}));
            _javaTypeToBuildFromMethod.Add(itfHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { itfHolder, itfRefType}));
            _javaTypeToBuildFromMethod.Add(boolArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { boolArrayHolder, boolArrayRefType}));
            _javaTypeToBuildFromMethod.Add(byteArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { byteArrayHolder, byteArrayRefType}));
            _javaTypeToBuildFromMethod.Add(shortArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { shortArrayHolder, shortArrayRefType}));
            _javaTypeToBuildFromMethod.Add(intArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { intArrayHolder, intArrayRefType}));
            _javaTypeToBuildFromMethod.Add(longArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { longArrayHolder, longArrayRefType}));
            _javaTypeToBuildFromMethod.Add(floatArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { floatArrayHolder, floatArrayRefType}));
            _javaTypeToBuildFromMethod.Add(doubleArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { doubleArrayHolder, doubleArrayRefType}));
            _javaTypeToBuildFromMethod.Add(stringArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { stringArrayHolder, stringArrayRefType}));
            _javaTypeToBuildFromMethod.Add(jCalArrayHolder, classType.GetMethod("BuildFromJavaHolder", new Type[] { jCalArrayHolder, dateArrayRefType}));

            // Mapping CROSS-VM TYPES
            _crossVmTypes = new Hashtable();
            // Members of this set skip both the converter tables and the array branch, and are
            // treated as identical on both sides.
            _crossVmTypes.Add(boolType, stringType);
            _crossVmTypes.Add(byteType, byteType);
            _crossVmTypes.Add(shortType, shortType);
            _crossVmTypes.Add(intType, intType);
            _crossVmTypes.Add(longType, longType);
            _crossVmTypes.Add(floatType, floatType);
            _crossVmTypes.Add(doubleType, doubleType);
            _crossVmTypes.Add(stringType, stringType);
            _crossVmTypes.Add(boolArrayType, boolArrayType);
            _crossVmTypes.Add(byteArrayType, byteArrayType);
            _crossVmTypes.Add(shortArrayType, shortArrayType);
            _crossVmTypes.Add(intArrayType, intArrayType);
            _crossVmTypes.Add(longArrayType, longArrayType);
            _crossVmTypes.Add(floatArrayType, floatArrayType);
            _crossVmTypes.Add(doubleArrayType, doubleArrayType);
            _crossVmTypes.Add(stringArrayType, stringArrayType);

            // GenericClrBean supplies the generic bean converters; its overloads are located by
            // the (object, ref object) signature.
            System.Type beanType = typeof(GenericClrBean);
            _convertToJavaType = beanType.GetMethod("ConvertToJavaType", new Type[] { objectType, objectRefType});
            _convertToJavaHolder = beanType.GetMethod("ConvertToJavaHolder", new Type[] { objectType, objectRefType});
            _buildFromJavaType = beanType.GetMethod("BuildFromJavaType", new Type[] { objectType, objectRefType});
            _buildFromJavaHolder = beanType.GetMethod("BuildFromJavaHolder", new Type[] {objectType, objectRefType});

            // Mapping cachees pour les interfaces Java et leurs proxies
            _javaInterfaceToCsInterface = new Hashtable();
            _javaTypeToCsProxy = new Hashtable();

            // Mapping pour les types contenus dans le module dynamique
            AppDomain thisApplicationDomain = System.Threading.Thread.GetDomain();
            AssemblyName assemblyName = new AssemblyName();
            assemblyName.Name = "DynamicClrAssembly";
            AssemblyBuilder dynamicAssembly = thisApplicationDomain.DefineDynamicAssembly(assemblyName, AssemblyBuilderAccess.RunAndSave);
            // Every emitted interface and proxy lives in this one module. DefineType throws on a
            // duplicate name, which is why each emitting method checks its cache first.
            _moduleBuilder = dynamicAssembly.DefineDynamicModule("DynamicClrModule","myAssembly.dll");
            
            // Seeds the CLR-type table with the types whose CLR side is fixed in advance, rather
            // than emitted.
            _javaTypeToCsType = new Hashtable();
            // A Java calendar appears as DateTime in emitted signatures, and a calendar array as
            // DateTime[].
            _javaTypeToCsType.Add(jCalType, dateType);
            _javaTypeToCsType.Add(replicaClass, itfType);
            _javaTypeToCsType.Add(jCalArrayType, dateArrayType);
            // Holders map to by-ref CLR types, so an emitted method exposes a holder parameter as
            // a ref parameter. For example, IntHolder becomes ref int.
            _javaTypeToCsType.Add(boolHolder, boolRefType);
            _javaTypeToCsType.Add(byteHolder, byteRefType);
            _javaTypeToCsType.Add(shortHolder, shortRefType);
            _javaTypeToCsType.Add(intHolder, intRefType);
            _javaTypeToCsType.Add(longHolder, longRefType);
            _javaTypeToCsType.Add(floatHolder, floatRefType);
            _javaTypeToCsType.Add(doubleHolder, doubleRefType);
            _javaTypeToCsType.Add(stringHolder, stringRefType);
            _javaTypeToCsType.Add(jCalHolder, dateRefType);
            _javaTypeToCsType.Add(itfHolder, itfRefType);
            _javaTypeToCsType.Add(boolArrayHolder, boolArrayRefType);
            _javaTypeToCsType.Add(byteArrayHolder, byteArrayRefType);
            _javaTypeToCsType.Add(shortArrayHolder, shortArrayRefType);
            _javaTypeToCsType.Add(intArrayHolder, intArrayRefType);
            _javaTypeToCsType.Add(longArrayHolder, longArrayRefType);
            _javaTypeToCsType.Add(floatArrayHolder, floatArrayRefType);
            _javaTypeToCsType.Add(doubleArrayHolder, doubleArrayRefType);
            _javaTypeToCsType.Add(stringArrayHolder, stringArrayRefType);
            _javaTypeToCsType.Add(jCalArrayHolder, dateArrayRefType);
        }

        // Convert A CLR object to a JAVA object (according to the signature)
        public static void convertToJava(object csParameter, Type csType, ref object javaParameter, Type javaType)
        {
            // The Hashtable indexer yields null for an unknown key, which selects one of the
            // fallback branches below.
            MethodInfo convertMethod = (System.Reflection.MethodInfo)_javaTypeToConvertToMethod[javaType];
            if (convertMethod != null)
            {
                // Holder targets get a fresh instance from the parameterless constructor when the
                // caller passed none, so a generic holder converter always receives an object to
                // fill.
                if (javaParameter == null && typeof(Holder).IsAssignableFrom(javaType))
                {
                    javaParameter = javaType.GetConstructor(new Type[0]).Invoke(new object[0]);
                }
                // Reflection copies the ref argument's final value back into its array slot, so
                // the converted result is read from convertParams[1] after the call.
                object[] convertParams = { csParameter, javaParameter };

                // Every registered converter is static, so the target passed to Invoke is ignored.
                convertMethod.Invoke(convertMethod.DeclaringType, convertParams);
                javaParameter = convertParams[1];
            }
            else if ((csType.IsArray || (csType.IsByRef && csType.GetElementType().IsArray)) && !_crossVmTypes.ContainsKey(javaType))
            {
                if (javaType.IsArray)
                {
                    // The existing Java value must be null or an object[]; it is passed so that a
                    // same-length array can be reused.
                    object[] javaParameterCasted = (object[])javaParameter;
                    ConvertToJavaType((object[]) csParameter, ref javaParameterCasted, javaType);
                    javaParameter = javaParameterCasted;
                }
                else
                {
                    // The Java type here is a holder whose value is an array; the holder itself
                    // becomes the output.
                    ConvertToJavaHolder((object[]) csParameter, ref javaParameter, javaType);
                }
            }
            else
            {
                // Cross-VM types and any type with no converter are handed over as the same
                // reference.
                javaParameter = csParameter;
            }
        }

        // Convert A JAVA object to a CLR object (according to the signature)
        public static void buildFromJava(object javaParameter, Type javaType, ref object csParameter, Type csType)
        {
            // Dispatch mirrors convertToJava: a registered converter, then the array branch, then
            // pass-through.
            MethodInfo buildMethod = (System.Reflection.MethodInfo)_javaTypeToBuildFromMethod[javaType];
            if (buildMethod != null)
            {
                // No holder is pre-created in this direction; the CLR output slot is passed so the
                // converter can reuse or replace it.
                object[] buildParams = { javaParameter, csParameter };

                buildMethod.Invoke(buildMethod.DeclaringType, buildParams);
                csParameter = buildParams[1];
            }
            else if ((csType.IsArray || (csType.IsByRef && csType.GetElementType().IsArray)) && !_crossVmTypes.ContainsKey(javaType))
            {
                if (javaType.IsArray)
                {
                    // The existing CLR value must be null or an object[]; BuildFromJavaType strips
                    // a by-ref csType before it allocates.
                    object[] csParameterCasted = (object[])csParameter;
                    BuildFromJavaType((object[]) javaParameter, ref csParameterCasted, csType);
                    csParameter = csParameterCasted;
                }
                else
                {
                    // Here javaParameter is a holder; BuildFromJavaHolder reads its array through
                    // getValue.
                    object[] csParameterCasted = (object[])csParameter;
                    BuildFromJavaHolder(javaParameter, ref csParameterCasted, csType);
                    csParameter = csParameterCasted;
                }
            }
            else
            {
                // Cross-VM types and any type with no converter are copied through as the same
                // reference.
                csParameter = javaParameter;
            }
        }                
        
        /// <summary>
        /// Must run for a method before its arguments go through convertToJava or buildFromJava;
        /// otherwise bean parameters reach the pass-through branch unchanged. The return type is
        /// registered as well as each parameter type.
        /// </summary>
        public static void createConvertersForMethod(MethodInfo method)
        {
            foreach (ParameterInfo paramInfo in method.GetParameters())
            {
                createConverterForType(paramInfo.ParameterType);
            }
            createConverterForType(method.ReturnType);
        }

        private static void createConverterForType(System.Type type)
        {
            // void, already registered types and cross-VM types are skipped; the ContainsKey guard
            // also stops Hashtable.Add from throwing on a duplicate key.
            if (!type.Equals(typeof(void)) && !_javaTypeToConvertToMethod.ContainsKey(type) && !_crossVmTypes.ContainsKey(type))
            {
                // Arrays, and holders wrapping arrays, get no entry, so the dispatchers route them
                // through the element-wise array branch.
                if (!isArray(type))
                {
                    if (typeof(Holder).IsAssignableFrom(type))
                    {
                        // A holder of a bean uses the generic holder converters, which work on the
                        // holder object itself.
                        _javaTypeToConvertToMethod.Add(type, _convertToJavaHolder);
                        _javaTypeToBuildFromMethod.Add(type, _buildFromJavaHolder);                        
                    }
                    else
                    {
                        // Adding the entry before scanning the getters ends recursion on cycles.
                        // For example, if bean A has getB() and B has getA(), the second visit to
                        // A finds A already registered and returns.
                        _javaTypeToConvertToMethod.Add(type, _convertToJavaType);
                        _javaTypeToBuildFromMethod.Add(type, _buildFromJavaType);                        
                        // Special management for IBeans
                        MethodInfo[] methods = type.GetMethods();
                        foreach(MethodInfo method in methods)
                        {
                            // A getter here is any public method whose name starts with "get",
                            // that takes no parameters and returns a value; its return type is
                            // registered recursively.
                            if (method.Name.StartsWith("get") && method.GetParameters().Length == 0 && !method.ReturnType.Equals(typeof(void)))
                            {
                                // This is a property, extract the type
                                createConverterForType(method.ReturnType);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reports whether a type is an array, looking through a holder to the type its getValue
        /// returns; for example, a holder whose getValue returns Foo[] counts as an array. A holder
        /// without a parameterless getValue makes this throw.
        /// </summary>
        private static bool isArray(System.Type type)
        {
            if (typeof(Holder).IsAssignableFrom(type))
            {
                type = type.GetMethod("getValue", new Type[0]).ReturnType;
            }
            return type.IsArray;
        }
        
        // CLR -> Java Conversion 
        public static void ConvertToJavaType(object[] iClrBeanArray, ref object[] oJavaBeanArray, System.Type javaType)
        {
            // A null input array yields a null output, whatever was passed in.
            if (iClrBeanArray == null)
            {
                oJavaBeanArray = null;
                return;
            }
            // The output array is reused only when it already has the same length; otherwise a new
            // one is allocated. For example, 3 inputs and an existing array of 2 produce a new
            // array of 3, and the old elements are dropped.
            if (oJavaBeanArray == null || iClrBeanArray.Length != oJavaBeanArray.Length)
            {
                // javaType must be an array type; its constructor taking an int length creates the
                // array, so the element type comes from javaType and not from the input.
                oJavaBeanArray = (System.Object[])javaType.GetConstructor(new System.Type[] { typeof(int) }).Invoke(new object[] { iClrBeanArray.Length });                
            }
            for (int i=0; i<iClrBeanArray.Length; i++)
            {                
                object iClrBean = iClrBeanArray[i];
                object oJavaBean = oJavaBeanArray[i];
                // Each existing output element is passed by reference, so GenericClrBean can fill
                // or replace it; the result is stored back into the array.
                GenericClrBean.ConvertToJavaType(iClrBean, ref oJavaBean);
                oJavaBeanArray[i] = oJavaBean;         
            }
        }

        // Java -> CLR Conversion 
        public static void BuildFromJavaType(object[] iJavaBeanArray, ref object[] oClrBeanArray, System.Type csType)
        {
            // The CLR type may arrive as a by-ref array type from a ref parameter; the array type
            // is needed to find the int-length constructor.
            if (csType.IsByRef)
            {
                csType = csType.GetElementType();
            }
            // A null Java array gives a null CLR array.
            if (iJavaBeanArray == null)
            {
                oClrBeanArray = null;
                return;
            }
            // As in ConvertToJavaType, the output is reused only when its length matches.
            if (oClrBeanArray == null || oClrBeanArray.Length != iJavaBeanArray.Length)
            {
                oClrBeanArray = (System.Object[]) csType.GetConstructor(new System.Type[] { typeof(int) }).Invoke(new object[] { iJavaBeanArray.Length });
            }
            for (int i=0; i<iJavaBeanArray.Length; i++)
            {                
                object iJavaBean = iJavaBeanArray[i];
                object oClrBean = oClrBeanArray[i];
                // Each element is built by GenericClrBean, with any existing CLR element offered
                // for reuse.
                GenericClrBean.BuildFromJavaType(iJavaBean, ref oClrBean);
                oClrBeanArray[i] = oClrBean;
            }
        }      

        // CLR -> Java Conversion 
        public static void ConvertToJavaHolder(object[] iClrBeanArray, ref object oJavaBeanArrayHolder, System.Type javaType)
        {
            // Get the data types
            System.Type javaHolderType = javaType.GetMethod("getValue", new System.Type[0]).ReturnType;
            // setValue is looked up with the type returned by getValue, so the holder type must
            // declare a matching getValue and setValue pair.
            System.Reflection.MethodInfo setValueMethod = javaType.GetMethod("setValue", new System.Type[] {javaHolderType});            
            // Create the temp holder
            if (oJavaBeanArrayHolder == null)
            {
                // A missing holder is created through its parameterless constructor, so the caller
                // always gets a holder back.
                oJavaBeanArrayHolder = javaType.GetConstructor(new System.Type[0]).Invoke(new object[0]);
            }
            // Starting from null makes ConvertToJavaType allocate a new array instead of reusing
            // the holder's current value; a null input stores null in the holder.
            object[] javaBeanArray = null;            
            // Convert the value
            if (iClrBeanArray != null)
            {
                ConvertToJavaType(iClrBeanArray, ref javaBeanArray, javaHolderType);
            }
            // Set the value
            setValueMethod.Invoke(oJavaBeanArrayHolder, new object[] {javaBeanArray});
        }

        // Java -> CLR Conversion 
        public static void BuildFromJavaHolder(object iJavaBeanArrayHolder, ref object[] oClrBeanArray, System.Type csType)
        {
            // A null holder gives a null CLR array.
            if (iJavaBeanArrayHolder == null)
            {
                oClrBeanArray = null;
                return;
            }
            // Get the value
            System.Reflection.MethodInfo getValueMethod = iJavaBeanArrayHolder.GetType().GetMethod("getValue", new System.Type[0]);
            // The holder's value must be null or an object[]; BuildFromJavaType then maps null to
            // null.
            object[] javaBeanArray = (object[]) getValueMethod.Invoke(iJavaBeanArrayHolder, new object[0]);
            // Then convert it
            BuildFromJavaType(javaBeanArray, ref oClrBeanArray, csType);
        }

        // Compute GUID for the given interface
        public static GuidAttribute GetGuidAttribute(System.Type genericType)
        {
            // Returns the GuidAttribute of the first interface on the type that is not
            // ICATJWSComInterface and carries one, or null if the type is null or no such
            // interface exists.
            GuidAttribute guidAttribute = null;
            if (genericType != null)
            {
                Type[] boundItfArray = genericType.GetInterfaces();
                foreach (Type boundItf in boundItfArray)
                {
                    // The marker interface is skipped so that the GUID comes from the business
                    // interface.
                    if (!boundItf.Equals(typeof(ICATJWSComInterface)))
                    {                        
                        GuidAttribute[] guidAttrArray = (GuidAttribute[]) boundItf.GetCustomAttributes(typeof(GuidAttribute), false);
                        if (guidAttrArray.Length > 0)
                        {
                            // The first match wins; later interfaces are not examined.
                            guidAttribute = guidAttrArray[0];
                            break;
                        }
                    }
                }
            }
            return guidAttribute;
        }

        // Create and return a CLR equivalent interface bean class from a big object java bean interface
        public static System.Type javaInterfaceToCsProxy(System.Type javaInterface)
        {
            // A cache hit returns the existing proxy type; DefineType would throw if the same name
            // were defined again.
            System.Type csProxy = (System.Type)_javaTypeToCsProxy[javaInterface];
            if (csProxy == null)
            {
                // Create the CsProxy name
                string proxyName = javaInterface.FullName +"ClrProxy";
                
                // Create the type builder, abstract class
                TypeBuilder typeBuilder = _moduleBuilder.DefineType(proxyName, _proxyItfAttributes);
                
                // Add interfaces
                System.Type csInterface = javaInterfaceToCsInterface(javaInterface);
                // The proxy type declares no members of its own; it combines the emitted CLR
                // interface with the ICATJWSComInterface marker, so an instance can be returned
                // from ConvertToClrProxy.
                typeBuilder.AddInterfaceImplementation(csInterface);
                typeBuilder.AddInterfaceImplementation(typeof(ICATJWSComInterface));
        
                // Create the Class instance
                csProxy = typeBuilder.CreateType();
                
                // Put the equivalent CLR type in a map
                _javaTypeToCsProxy.Add(javaInterface, csProxy);
             
                // The trace call runs only when tracing is active, so building the message costs
                // nothing otherwise.
                if (_trace.isActivated())
                {
                    _trace.println("Creating CLR proxy interface: "+csProxy+ " <=> "+javaInterface);
                }
            }
            return csProxy;                        
        }

        // Create and return a CLR equivalent interface bean class from a big object java bean interface
        public static System.Type javaTypeToCsProxy(System.Type javaType)
        {
            // Works like javaInterfaceToCsProxy but resolves the base interface through
            // javaTypeToCsType, so the proxy's base type carries the "I…Clr" name and exposes only
            // bean accessors and equals. Both methods share one cache.
            System.Type csProxy = (System.Type)_javaTypeToCsProxy[javaType];            
            if (csProxy == null)
            {
                // Create the CsProxy name
                string proxyName = javaType.FullName +"ClrProxy";
                
                // Create the type builder, abstract class
                TypeBuilder typeBuilder = _moduleBuilder.DefineType(proxyName, _proxyItfAttributes);
                // Get the interface implemented by this proxy
                System.Type csType = javaTypeToCsType(javaType);
                // Add interfaces
                typeBuilder.AddInterfaceImplementation(csType);
                // The marker interface is added last, as in javaInterfaceToCsProxy.
                typeBuilder.AddInterfaceImplementation(typeof(ICATJWSComInterface));
        
                // Create the Class instance
                csProxy = typeBuilder.CreateType();
                
                // Put the equivalent CLR type in a map
                _javaTypeToCsProxy.Add(javaType, csProxy);
                
                if (_trace.isActivated())
                {
                    _trace.println("Created CLR proxy type: "+csProxy+ " <=> "+javaType);
                }
            }
            return csProxy;            
        }
        
        // Create and return a CLR equivalent interface bean class from a big object java bean interface
        public static System.Type javaInterfaceToCsInterface(System.Type javaInterface)
        {
            // Emits one interface per Java interface, named after its full name plus "Clr", for
            // example "a.b.ShapeClr" for a.b.Shape. The cache prevents a second definition.
            System.Type csInterface = (System.Type)_javaInterfaceToCsInterface[javaInterface];
            if (csInterface == null)
            {
                // Create the CS interface name
                string interfaceName = javaInterface.FullName +"Clr";
                // Create the type builder, abstract class
                TypeBuilder typeBuilder = _moduleBuilder.DefineType(interfaceName, _proxyItfAttributes);

                // Build all methods
                MethodInfo[] methods = javaInterface.GetMethods();
                // Sort the methods (to get incremental VTable)
                Array.Sort(methods, new MethodComparator());
                // Every public method of the Java interface becomes an abstract method of the
                // emitted interface; the sort above fixes their order in the layout.
                foreach (MethodInfo methodInfo in methods)
                {
                    // Create the parameter type array
                    ParameterInfo[] parameterInfos = methodInfo.GetParameters();
                    Type[] parameterTypes = new System.Type[parameterInfos.Length];
                    for (int i=0; i<parameterInfos.Length; i++)
                    {
                        // Parameter and return types are mapped through javaTypeToCsType, which
                        // may emit further bean interfaces before this one is finished.
                        parameterTypes[i] = javaTypeToCsType(parameterInfos[i].ParameterType);
                    }
                    // Create the returnType
                    System.Type returnType = javaTypeToCsType(methodInfo.ReturnType);

                    // Create the method
                    MethodBuilder methodBuilder = typeBuilder.DefineMethod(methodInfo.Name, _methodAttributes, returnType, parameterTypes);

                    // Create the paramters with their direction
                    for (int i=0; i<parameterInfos.Length; i++)
                    {
                        // A holder parameter is marked [In, Out] so its value can come back to the
                        // caller; every other parameter is [In].
                        ParameterAttributes attributes =  (typeof(Holder).IsAssignableFrom(parameterInfos[i].ParameterType)) ? ParameterAttributes.Out | ParameterAttributes.In : ParameterAttributes.In;
                        // Parameter positions start at 1, because position 0 refers to the return
                        // value.
                        ParameterBuilder paramBuilder = methodBuilder.DefineParameter(i+1, attributes, parameterInfos[i].Name);
                    }
                }
                
                // Must set the GUID interface and the interface type
                GuidAttribute[] guidAttribute = (GuidAttribute[]) javaInterface.GetCustomAttributes(typeof(GuidAttribute), false);
                // The Java interface must carry a GuidAttribute: the emitted interface copies its
                // GUID value, and without one, indexing the empty attribute array throws.
                ConstructorInfo guidAttributeConstructor = typeof(GuidAttribute).GetConstructor(new Type[] {typeof(string)});
                CustomAttributeBuilder attrBuilder = new CustomAttributeBuilder(guidAttributeConstructor, new object[] {guidAttribute[0].Value});
                typeBuilder.SetCustomAttribute(attrBuilder);
                ConstructorInfo attribConstructor = typeof(InterfaceTypeAttribute).GetConstructor(new Type[] {typeof(ComInterfaceType)});
                // Marks the emitted interface as IUnknown-based, so its methods are laid out in
                // declaration order with no IDispatch slots.
                attrBuilder = new CustomAttributeBuilder(attribConstructor, new object[] {ComInterfaceType.InterfaceIsIUnknown});
                typeBuilder.SetCustomAttribute(attrBuilder);
                                
                // Create the Class instance
                csInterface = typeBuilder.CreateType();
            
                if (_trace.isActivated())
                {
                    // Lists the methods of the created type, indented with TAB, between the header
                    // line and a closing brace.
                    _trace.println("Defined CLR interface: "+interfaceName +" ("+guidAttribute[0].Value+") <=> "+javaInterface+ " {");
                    MethodInfo[] clrMethods = csInterface.GetMethods();
                    for (int i=0; i<clrMethods.Length;i++)
                    {
                        _trace.println(TAB+clrMethods[i]);
                    }
                    _trace.println("}");
                }
                // The interface is cached only after CreateType succeeds, so a failure leaves no
                // entry behind.
                _javaInterfaceToCsInterface.Add(javaInterface, csInterface);
            }
            return csInterface;
        }

        // Create and return a CLR equivalent interface bean class from a big object java bean interface
        public static System.Type javaTypeToCsType(System.Type javaType)
        {
            // Resolves the CLR type for a Java type in four ways: a seeded or cached entry,
            // identity for cross-VM types and void, a by-ref or array form of the element's
            // interface, or a newly emitted bean interface.
            System.Type csType = (System.Type)_javaTypeToCsType[javaType];            
            if (csType == null)
            {
                // If the java type has to be the same as the clr one (early binding)
                if(_crossVmTypes.ContainsKey(javaType) || javaType.Equals(typeof(void)))
                {
                    // Identity results are returned without being cached, because the cross-VM
                    // check is cheap and keeps the table small.
                    csType = javaType;
                    return csType;
                }
                                
                // The CLR type of a holder is the emitted interface of the type its getValue
                // returns, used by reference.
                if (typeof(Holder).IsAssignableFrom(javaType))
                {
                    // The clr class associated to the java holder is the type of the first field
                    System.Type javaClassType = javaType.GetMethod("getValue", new Type[0]).ReturnType;
                    string csClass = null;    
                    if (javaClassType.IsArray)
                    {   
                        System.Type javaClassArrayType = javaClassType.GetElementType();
                        // For a holder of a.b.Point[], the name becomes "a.b.IPointClr[]&", the
                        // by-ref array of the emitted interface.
                        csClass = javaClassArrayType.Namespace +".I"+ javaClassArrayType.Name +"Clr[]&"; 
                    }
                    else
                    {
                        // For a holder of a.b.Point, the name becomes "a.b.IPointClr&".
                        csClass = javaClassType.Namespace +".I"+ javaClassType.Name+"Clr&";
                    }

                    
                    // Emits the element interface first, because the module can only resolve the
                    // by-ref or array name once the base name has been defined.
                    javaTypeToCsType(javaClassType);
                    csType = _moduleBuilder.GetType(csClass);
                    // The recursive call may already have added this key, and Hashtable.Add throws
                    // on duplicates.
                    if (!_javaTypeToCsType.ContainsKey(javaType))
                    {
                        _javaTypeToCsType.Add(javaType, csType);
                        _trace.println("Defined CLR type: "+csType+ " <=> "+javaType);
                    }
                }
                else if (javaType.IsArray)
                {
                    // A bean array maps to an array of the element's emitted interface. For
                    // example, a.b.Point[] becomes "a.b.IPointClr[]", once a.b.Point has been
                    // emitted.
                    System.Type javaClassArrayType = javaType.GetElementType();
                    string csClass = javaClassArrayType.Namespace +".I"+ javaClassArrayType.Name +"Clr[]";
                    javaTypeToCsType(javaClassArrayType);
                    csType = _moduleBuilder.GetType(csClass);
                    if (!_javaTypeToCsType.ContainsKey(javaType))
                    {
                        _javaTypeToCsType.Add(javaType, csType);
                        _trace.println("Defined CLR type: "+csType+ " <=> "+javaType);
                    }
                }
                else
                {
                    // Create the CS interface name
                    string interfaceName = javaType.Namespace +".I"+ javaType.Name +"Clr";
                    // Create the type builder, abstract class
                    TypeBuilder typeBuilder = _moduleBuilder.DefineType(interfaceName, _itfAttributes);

                    // For a java bean, create only "get"/"set" methods + "equals" method
                    csType = _moduleBuilder.GetType(interfaceName);
                    // A provisional entry from the module's lookup of the just-defined name is
                    // stored before the property types are walked, so a bean that refers to
                    // itself, directly or through others, finds this entry instead of defining the
                    // name twice.
                    _javaTypeToCsType.Add(javaType, csType);
                    // Each bean interface gets an equals method whose parameter is the interface
                    // itself, defined ahead of the sorted accessors.
                    MethodBuilder getBuilder = typeBuilder.DefineMethod("equals", _methodAttributes, typeof(bool), new Type[] {csType});
                    ParameterBuilder paramEqualsBuilder = getBuilder.DefineParameter(1, ParameterAttributes.In, "iBean");

                    // Build all methods
                    MethodInfo[] methods = javaType.GetMethods();
                    // Sort the methods (to get incremental VTable)
                    Array.Sort(methods, new MethodComparator());
                    // Methods are visited in comparer order, so the slot order of the accessors
                    // does not depend on the order in which reflection returns them.
                    foreach (MethodInfo method in methods)
                    {
                        // Exclude methods
                        if (!( ( !method.Name.StartsWith("get") || method.GetParameters().Length > 0 || method.ReturnType.Equals(typeof(void)) ) &&
                               ( !(method.Name.StartsWith("set") && method.GetParameters().Length == 1) || !method.ReturnType.Equals(typeof(void)) ) ))
                        {
                            // Only getters (a "get" prefix, no parameters, non-void return) and
                            // setters (a "set" prefix, one parameter, void return) reach this
                            // point; all other methods are left out of the interface.
                            ParameterInfo[] parameterInfos = method.GetParameters();
                            Type[] parameterTypes = new System.Type[parameterInfos.Length];
                            for (int i=0; i<parameterInfos.Length; i++)
                            {
                                // A property whose type is this bean, or a bean still under
                                // construction, resolves through the provisional entry.
                                parameterTypes[i] = javaTypeToCsType(parameterInfos[i].ParameterType);
                            }
                            // Create the returnType
                            System.Type returnType = javaTypeToCsType(method.ReturnType);
                        
                            // Create the method
                            MethodBuilder methodBuilder = typeBuilder.DefineMethod(method.Name, _methodAttributes, returnType, parameterTypes);
                        
                            // Create the paramters with their direction
                            for (int i=0; i<parameterInfos.Length; i++)
                            {
                                // Bean accessor parameters are all [In], unlike the holder-aware
                                // directions in javaInterfaceToCsInterface.
                                ParameterBuilder paramBuilder = methodBuilder.DefineParameter(i+1, ParameterAttributes.In, parameterInfos[i].Name);
                            }
                        }
                    }
                    // Must set the GUID interface and the interface type
                    GuidAttribute[] guidAttribute = (GuidAttribute[]) javaType.GetCustomAttributes(typeof(GuidAttribute), false);
                    // The Java bean type must carry a GuidAttribute, which is copied to the
                    // emitted interface; without one, indexing the empty attribute array throws.
                    ConstructorInfo guidAttributeConstructor = typeof(GuidAttribute).GetConstructor(new Type[] {typeof(string)});
                    CustomAttributeBuilder attrBuilder = new CustomAttributeBuilder(guidAttributeConstructor, new object[] {guidAttribute[0].Value});
                    typeBuilder.SetCustomAttribute(attrBuilder);
                    ConstructorInfo attribConstructor = typeof(InterfaceTypeAttribute).GetConstructor(new Type[] {typeof(ComInterfaceType)});
                    attrBuilder = new CustomAttributeBuilder(attribConstructor, new object[] {ComInterfaceType.InterfaceIsIUnknown});
                    typeBuilder.SetCustomAttribute(attrBuilder);
                    
                    // Create the Class instance
                    csType = typeBuilder.CreateType();
                    // Replaces the provisional entry with the created type, so later lookups
                    // return the finished interface.
                    if (_javaTypeToCsType.ContainsKey(javaType))
                    {
                        _javaTypeToCsType.Remove(javaType);
                    }
                    _javaTypeToCsType.Add(javaType, csType);

                    if (_trace.isActivated())
                    {
                        // Prints the created type's GUID and methods; this listing runs only when
                        // tracing is active.
                        _trace.println("Defined CLR type: "+csType+ " ("+guidAttribute[0].Value+") <=> "+javaType+ " {");
                        MethodInfo[] clrMethods = csType.GetMethods();
                        for (int i=0; i<clrMethods.Length;i++)
                        {
                            _trace.println(TAB+clrMethods[i]);
                        }
                        _trace.println("}");
                    }                                       
                }
            }
            return csType;
        }

        // Create the CLR Proxy
        public static ICATJWSComInterface ConvertToClrProxy(object iJavaProxy)
        {
            // Returns null for a null Java object; otherwise the result is a proxy that implements
            // the emitted interface and ICATJWSComInterface.
            ICATJWSComInterface oCsProxy = null;
            if ( iJavaProxy != null)
            {
                System.Type javaClass = iJavaProxy.GetType();
                // For a concrete class, the first interface it reports is used. A class that
                // implements no interface is passed on as itself.
                if (!javaClass.IsInterface)
                {
                    // Search the first interface
                    System.Type[] javaInterfaceArray =  javaClass.GetInterfaces();
                    if (javaInterfaceArray != null && javaInterfaceArray.Length>0)
                    {
                        javaClass = javaInterfaceArray[0];
                    }
                }
                // Creates or fetches the proxy type for the chosen interface, emitting the
                // COM-style interface it extends on first use.
                System.Type proxyType = ClrConverter.javaInterfaceToCsProxy(javaClass);
                if (proxyType != null)
                {                    
                    // The proxy is created for the single proxy type, and calls on it are handled
                    // by a GenericClrProxy built from the proxy type, the chosen Java interface
                    // and the original Java object.
                    oCsProxy = (ICATJWSComInterface) Proxy.newProxyInstance(
                                                                             new System.Type[] {proxyType},
                                                                             new GenericClrProxy(proxyType, javaClass, iJavaProxy));
                }
            } 
            return oCsProxy;
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(bool iBoolean, ref BooleanHolder oBoolean)
        {
            // Each scalar holder converter reuses the caller's holder when one exists and creates
            // one otherwise, then stores the value with setValue.
            if (oBoolean == null)
            {
                oBoolean = new BooleanHolder();
            }
            oBoolean.setValue(iBoolean);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(BooleanHolder iBoolean, ref bool oBoolean)
        {
            // Each scalar build converter reads the value directly with getValue, so it needs a
            // non-null holder.
            oBoolean = iBoolean.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(sbyte iByte, ref ByteHolder oByte)
        {
            // Same reuse-or-create pattern for the sbyte value and its holder.
            if (oByte == null)
            {
                oByte = new ByteHolder();
            }
            oByte.setValue(iByte);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(ByteHolder iByte, ref sbyte oByte)
        {
            oByte = iByte.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(short iShort, ref ShortHolder oShort)
        {
            // Same reuse-or-create pattern for the short value and its holder.
            if (oShort == null)
            {
                oShort = new ShortHolder();
            }
            oShort.setValue(iShort);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(ShortHolder iShort, ref short oShort)
        {
            oShort = iShort.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(int iInt, ref IntHolder oInt)
        {
            if (oInt == null)
            {
                oInt = new IntHolder();
            }
            oInt.setValue(iInt);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(IntHolder iInt, ref int oInt)
        {
            oInt = iInt.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(long iLong, ref LongHolder oLong)
        {
            if (oLong == null)
            {
                oLong = new LongHolder();
            }
            oLong.setValue(iLong);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(LongHolder iLong, ref long oLong)
        {
            oLong = iLong.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(float iFloat, ref FloatHolder oFloat)
        {
            if (oFloat == null)
            {
                oFloat = new FloatHolder();
            }
            oFloat.setValue(iFloat);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(FloatHolder iFloat, ref float oFloat)
        {
            oFloat = iFloat.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(double iDouble, ref DoubleHolder oDouble)
        {
            if (oDouble == null)
            {
                oDouble = new DoubleHolder();
            }
            oDouble.setValue(iDouble);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(DoubleHolder iDouble, ref double oDouble)
        {
            oDouble = iDouble.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(string iString, ref StringHolder oString)
        {
            // A null string is stored as it is; the holder is still created.
            if (oString == null)
            {
                oString = new StringHolder();
            }
            oString.setValue(iString);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(StringHolder iString, ref string oString)
        {
            oString = iString.getValue();            
        }

        // ConvertToJavaType
        public static void ConvertToJavaType(DateTime iDate, ref java.util.GregorianCalendar oDate)
        {
            // The "s" pattern gives yyyy-MM-ddTHH:mm:ss with no fraction and no offset, and the
            // appended "Z" lets the GMT parser below accept it. The wall-clock value is treated as
            // GMT whatever the DateTime's Kind, and any sub-second part is dropped.
            string iDateFormat = iDate.ToString("s");
            iDateFormat = iDateFormat + "Z";
            java.util.TimeZone timeZone = java.util.TimeZone.getTimeZone("GMT");
            // The pattern matches the string built above exactly, including the literal T and Z.
            java.text.SimpleDateFormat simpleDateFormat = new java.text.SimpleDateFormat("yyyy-MM-dd'T'HH:mm:ss'Z'"); //$NON-NLS-1$
            simpleDateFormat.setTimeZone(timeZone);
            // Parsing happens before the target is touched, so a parse failure leaves any existing
            // calendar unchanged.
            java.util.Date oDateFormat = simpleDateFormat.parse(iDateFormat);
            
            // An existing calendar is reused: its zone is set to GMT and its time overwritten;
            // otherwise a new GMT calendar is created.
            if (oDate != null)
            {
                oDate.setTimeZone(timeZone);
                oDate.setTime(oDateFormat);
            }
            else
            {
                oDate = new java.util.GregorianCalendar();
                oDate.setTimeZone(timeZone);
                oDate.setTime(oDateFormat);
            }
        }

        // BuildFromJavaType
        public static void BuildFromJavaType(java.util.GregorianCalendar iDate, ref DateTime oDate)
        {
            // A null calendar leaves the output DateTime unchanged.
            if (iDate != null)
            {
                // Formatting in GMT undoes the GMT interpretation used by ConvertToJavaType, so a
                // value converted both ways keeps its wall-clock fields.
                java.text.SimpleDateFormat simpleDateFormat = new java.text.SimpleDateFormat("yyyy-MM-dd'T'HH:mm:ss'Z'"); //$NON-NLS-1$
                simpleDateFormat.setTimeZone(java.util.TimeZone.getTimeZone("GMT"));
                java.util.Date date = iDate.getTime();
                string inputFormat = simpleDateFormat.format(date);
                // The fixed pattern puts the year at offset 0 (4 digits), the month at 5, the day
                // at 8, the hour at 11, the minute at 14 and the second at 17 (2 digits each); the
                // separators at offsets 4, 7, 10, 13 and 16 are skipped.
                int year = Convert.ToInt32(inputFormat.Substring(0, 4));
                int month = Convert.ToInt32(inputFormat.Substring(5, 2));
                int day = Convert.ToInt32(inputFormat.Substring(8, 2));
                int hour = Convert.ToInt32(inputFormat.Substring(11, 2));
                int minute = Convert.ToInt32(inputFormat.Substring(14, 2));
                int second = Convert.ToInt32(inputFormat.Substring(17, 2));
                // The DateTime is built without a Kind, so it is Unspecified, and the calendar's
                // milliseconds are lost.
                oDate = new DateTime(year, month, day, hour, minute, second);
            }
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(DateTime iDate, ref GregorianCalendarHolder oDate)
        {
            if (oDate == null)
            {
                oDate = new GregorianCalendarHolder();
            }
            // The holder always receives a new calendar rather than reusing the one it already
            // holds.
            java.util.GregorianCalendar oDateValue = null;
            ConvertToJavaType(iDate, ref oDateValue);
            oDate.setValue(oDateValue);            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(GregorianCalendarHolder iDate, ref DateTime oDate)
        {
            // A null holder leaves the output DateTime unchanged.
            if (iDate != null)
            {
                java.util.GregorianCalendar iDateValue = iDate.getValue();                
                BuildFromJavaType(iDateValue, ref oDate);
            }
        }

        // ConvertToJavaType
        public static void ConvertToJavaType(com.quavanex.catjsystem.catjsyreplica.IReplica iReplica, ref com.quavanex.catjsystem.catjsyreplica.Replica oReplica)
        {
            // A direct cast, which throws InvalidCastException if the IReplica instance is not a
            // Replica; null passes through as null.
            oReplica = (Replica)iReplica;
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(com.quavanex.catjsystem.catjsyreplica.IReplica iReplica, ref ReplicaHolder oReplica)
        {
            if (oReplica == null)
            {
                oReplica = new ReplicaHolder();
            }
            // Uses the same cast as ConvertToJavaType before storing the value in a reused or new
            // holder.
            oReplica.setValue((Replica)iReplica);            
        }

        // BuildFromJavaType
        public static void BuildFromJavaType(com.quavanex.catjsystem.catjsyreplica.Replica iReplica, ref com.quavanex.catjsystem.catjsyreplica.IReplica oReplica)
        {
            // Replica is assigned straight to the IReplica reference, with no conversion.
            oReplica = iReplica;            
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(ReplicaHolder iReplica, ref com.quavanex.catjsystem.catjsyreplica.IReplica oReplica)
        {
            // Requires a non-null holder and returns its stored Replica as the IReplica output.
            oReplica = iReplica.getValue();            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(Boolean[] iBooleanArray, ref BooleanArrayHolder oBooleanArray)
        {
            // Array holders follow the scalar pattern: reuse or create the holder, then store the
            // array with setValue.
            if (oBooleanArray == null)
            {
                oBooleanArray = new BooleanArrayHolder();
            }
            oBooleanArray.setValue(iBooleanArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(BooleanArrayHolder iBooleanArray, ref Boolean[] oBooleanArray)
        {
            // Array build converters read the holder's value with getValue and need a non-null
            // holder.
            oBooleanArray = iBooleanArray.getValue();
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(sbyte[] iByteArray, ref ByteArrayHolder oByteArray)
        {
            if (oByteArray == null)
            {
                oByteArray = new ByteArrayHolder();
            }
            oByteArray.setValue(iByteArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(ByteArrayHolder iByteArray, ref sbyte[] oByteArray)
        {
            oByteArray = iByteArray.getValue();
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(short[] iShortArray, ref ShortArrayHolder oShortArray)
        {
            if (oShortArray == null)
            {
                oShortArray = new ShortArrayHolder();
            }
            oShortArray.setValue(iShortArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(ShortArrayHolder iShortArray, ref short[] oShortArray)
        {
            oShortArray = iShortArray.getValue();
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(int[] iIntArray, ref IntArrayHolder oIntArray)
        {
            if (oIntArray == null)
            {
                oIntArray = new IntArrayHolder();
            }
            oIntArray.setValue(iIntArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(IntArrayHolder iIntArray, ref int[] oIntArray)
        {
            oIntArray = iIntArray.getValue();
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(long[] iLongArray, ref LongArrayHolder oLongArray)
        {
            if (oLongArray == null)
            {
                oLongArray = new LongArrayHolder();
            }
            oLongArray.setValue(iLongArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(LongArrayHolder iLongArray, ref long[] oLongArray)
        {
            oLongArray = iLongArray.getValue();
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(float[] iFloatArray, ref FloatArrayHolder oFloatArray)
        {
            if (oFloatArray == null)
            {
                oFloatArray = new FloatArrayHolder();
            }
            oFloatArray.setValue(iFloatArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(FloatArrayHolder iFloatArray, ref float[] oFloatArray)
        {
            oFloatArray = iFloatArray.getValue();
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(double[] iDoubleArray, ref DoubleArrayHolder oDoubleArray)
        {
            if (oDoubleArray == null)
            {
                oDoubleArray = new DoubleArrayHolder();
            }
            oDoubleArray.setValue(iDoubleArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(DoubleArrayHolder iDoubleArray, ref double[] oDoubleArray)
        {
            oDoubleArray = iDoubleArray.getValue();
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(string[] iStringArray, ref StringArrayHolder oStringArray)
        {
            if (oStringArray == null)
            {
                oStringArray = new StringArrayHolder();
            }
            oStringArray.setValue(iStringArray);
        }
        
        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(StringArrayHolder iStringArray, ref string[] oStringArray)
        {
            // The string-array variant also accepts a null holder and then yields a null array.
            if (iStringArray == null)
            {
                oStringArray = null;
            }
            else
            {
                oStringArray = iStringArray.getValue();
            }
        }

        // ConvertToJavaType
        public static void ConvertToJavaType(DateTime[] iDateTimeArray, ref java.util.GregorianCalendar[] oDateTimeArray)
        {
            if (iDateTimeArray == null)
            {
                oDateTimeArray = null;
                return;
            }
            // The output array is reused only when its length matches the input; otherwise a new
            // array is allocated.
            if (oDateTimeArray == null || iDateTimeArray.Length != oDateTimeArray.Length)
            {
                oDateTimeArray = new java.util.GregorianCalendar[iDateTimeArray.Length];                
            }
            for (int i=0; i<iDateTimeArray.Length; i++)
            {
                // Passing the element by reference lets the scalar converter reuse an existing
                // calendar in that slot or create one in a null slot.
                ConvertToJavaType(iDateTimeArray[i], ref oDateTimeArray[i]);
            }
        }

        // BuildFromJavaType
        public static void BuildFromJavaType(java.util.GregorianCalendar[] iDateTimeArray, ref DateTime[] oDateTimeArray)
        {
            if (iDateTimeArray == null)
            {
                oDateTimeArray = null;
                return;
            }
            // Same length rule as the calendar array conversion above.
            if (oDateTimeArray == null || iDateTimeArray.Length != oDateTimeArray.Length)
            {
                oDateTimeArray = new DateTime[iDateTimeArray.Length];                
            }
            for (int i=0; i<iDateTimeArray.Length; i++)
            {
                // A null calendar element leaves the corresponding DateTime slot unchanged, so a
                // newly allocated array keeps DateTime's default value there.
                BuildFromJavaType(iDateTimeArray[i], ref oDateTimeArray[i]);
            }
            
        }

        // ConvertToJavaHolder
        public static void ConvertToJavaHolder(DateTime[] iDateArray, ref GregorianCalendarArrayHolder oDateArray)
        {
            if (oDateArray == null)
            {
                oDateArray = new GregorianCalendarArrayHolder();
            }
            // A null input array leaves the holder's current value untouched, unlike the generic
            // array-holder converter, which stores null.
            if (iDateArray != null)
            {
                // The calendar array always starts as null, so a new array is built instead of
                // reusing the one in the holder.
                java.util.GregorianCalendar[] oDateValue = null;
                ConvertToJavaType(iDateArray, ref oDateValue);
                oDateArray.setValue(oDateValue);            
            }
        }

        // BuildFromJavaHolder
        public static void BuildFromJavaHolder(GregorianCalendarArrayHolder iStringArray, ref DateTime[] oStringArray)
        {
            // A null holder gives a null DateTime array; otherwise the held calendars are
            // converted element by element.
            if (iStringArray == null)
            {
                oStringArray = null;
            }
            else
            {
                BuildFromJavaType(iStringArray.getValue(), ref oStringArray);
            }
        }       

        /// <summary>
        /// Assigned once in the type initializer; every emitting method defines its types in this
        /// module.
        /// </summary>
        private static ModuleBuilder _moduleBuilder;

        /// <summary>
        /// Indentation used when the trace lists the methods of an emitted type.
        /// </summary>
        private const string TAB = "    ";        
        
        /// <summary>
        /// Interface members must be public, virtual and abstract; NewSlot gives each method its
        /// own slot instead of overriding an inherited one.
        /// </summary>
        private static MethodAttributes _methodAttributes = MethodAttributes.Public     |
                                                            MethodAttributes.Virtual    |
                                                            MethodAttributes.HideBySig  |
                                                            MethodAttributes.NewSlot    |
                                                            MethodAttributes.Abstract;

        /// <summary>
        /// Attributes of the bean interfaces emitted by javaTypeToCsType.
        /// </summary>
        private static TypeAttributes   _itfAttributes      = TypeAttributes.Public    |
                                                              TypeAttributes.Interface |
                                                              TypeAttributes.Abstract;

        private static TypeAttributes   _proxyAttributes = TypeAttributes.Public    |
                                                           TypeAttributes.Class     |
                                                           TypeAttributes.Abstract;

        /// <summary>
        /// Attributes shared by the proxy interfaces and the interfaces built by
        /// javaInterfaceToCsInterface; despite the proxy naming, every type defined with them is an
        /// interface.
        /// </summary>
        private static TypeAttributes   _proxyItfAttributes = TypeAttributes.Public   |
                                                              TypeAttributes.Interface|
                                                              TypeAttributes.Abstract;
    }
}
