/*
 * Holds the result of one service call: the model method, the matching reflected Java method, the
 * argument array and the return value, with the arguments and return value replaceable after
 * construction.
 */
using System;

namespace com.quavanex.catjwsinfra.transport.soap
{
public class Response
{
	private java.lang.reflect.Method _javaMethod;
	private com.quavanex.catjwsinfra.catjwsitools.model.IMethod _method;
	private object[] _params;
	private object _returnParam;
	
	public Response(com.quavanex.catjwsinfra.catjwsitools.model.IMethod method, java.lang.reflect.Method javaMethod, object[] @params, object returnParam)
	{
		_method = method;
		_javaMethod = javaMethod;
		// The caller's array is kept by reference, so later changes to that array are visible
		// through getParams.
		_params = @params;
		_returnParam = returnParam;
		
	} //Response
	
	public virtual com.quavanex.catjwsinfra.catjwsitools.model.IMethod getMethod()
	{
		return _method;
		
	} //getMethod
	
	public virtual object getReturnParam()
	{
		return _returnParam;
		
	} //getReturnParam
	
	public virtual object[] getParams()
	{
		return _params;
		
	} //getParams
	
	public virtual void setReturnParam(object iReturnParam)
	{
		_returnParam = iReturnParam;
		
	} //setReturnParam
	
	public virtual void setParams(object[] iParams)
	{
		_params = iParams;
		
	} //setParams
	
	/// <summary>
	/// MemberwiseClone
	/// ToString
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(4227077)]
	[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
	public virtual object MemberwiseClone()
	{
		com.ms.vjsharp.lang.ObjectImpl.clone(this);
		return base.MemberwiseClone();
	} //MemberwiseClone
	
	[com.ms.vjsharp.cor.JavaFlags(4227073)]
	public override System.String ToString()
	{
		return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
	} //ToString
	
} //Response
} //namespace com.quavanex.catjwsinfra.transport.soap
