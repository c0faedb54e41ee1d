/*
 * Exception that carries a component name and a message id, plus optional string parameters
 * grouped into four numbered types. Callers must first set the parameter count of each type with
 * setNbParam and then fill values with setMessageParam, which allocates one flat array sized to
 * the sum of the four counts. getNbParam and getMessageParam read the same layout back. All
 * getters and setters reject type numbers outside 1 to 4.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com
{
    namespace quavanex
    {
        namespace v5jsystem
        {
            namespace sidltube
            {
                public class CATComSidlTubeException : java.lang.Exception
                {
                    /// <summary>
                    /// Component name passed to the constructor; the tube classes always pass
                    /// "CATComSidlTubeException".
                    /// </summary>
                    private string _Component;

                    /// <summary>
                    /// Message id, such as "CANTCREATETUBE", "ReadString" or "WriteString" in the
                    /// tube classes.
                    /// </summary>
                    private string _MsgId;

                    /// <summary>
                    /// Parameter count for each of the four types, at index type-1. All counts
                    /// start at 0.
                    /// </summary>
                    private int[] _TabNbParams;

                    /// <summary>
                    /// All parameters in one array, grouped by type in order 1 to 4. It stays null
                    /// until setMessageParam first runs, so getMessageParam needs that call to have
                    /// happened.
                    /// </summary>
                    private string[] _Parameters;

                    public CATComSidlTubeException(string component, string msgId)
                    {
                        this._TabNbParams = new int[4];
                        this._TabNbParams[0] = 0;
                        this._TabNbParams[1] = 0;
                        this._TabNbParams[2] = 0;
                        this._TabNbParams[3] = 0;
                        this._Component = component;
                        this._MsgId = msgId;
                    }

                    public virtual string getComponent() => _Component;

                    public virtual string getMsgId() => _MsgId;

                    /// <summary>
                    /// Types are numbered 1 to 4 and stored at index type-1.
                    /// </summary>
                    public virtual int getNbParam(int typeOfParam)
                    {
                        if (typeOfParam < 1 || typeOfParam > 4)
                        {
                            throw new java.lang.ArrayIndexOutOfBoundsException();
                        }
                        return this._TabNbParams[typeOfParam - 1];
                    }

                    /// <summary>
                    /// The flat index is the sum of the counts of the lower types plus numParam-1.
                    /// With counts {2,3,0,1}, type 2 parameter 3 maps to 2+3+-1 = index 4.
                    /// </summary>
                    public virtual string getMessageParam(int typeOfParam, int numParam)
                    {
                        if (typeOfParam < 1 || typeOfParam > 4)
                        {
                            throw new java.lang.ArrayIndexOutOfBoundsException();
                        }
                        // numParam is 1-based and must not exceed the count set for its type.
                        if (numParam > this._TabNbParams[typeOfParam - 1] || numParam < 1)
                        {
                            throw new java.lang.ArrayIndexOutOfBoundsException();
                        }
                        int index = 0;
                        for (int i = 0; i < typeOfParam - 1; i++)
                        {
                            index += this._TabNbParams[i];
                        }
                        index = index + numParam - 1;
                        return this._Parameters[index];
                    }

                    /// <summary>
                    /// The count is stored without validation. A negative count only fails later,
                    /// when setMessageParam adds up the counts.
                    /// </summary>
                    public virtual void setNbParam(int typeOfParam, int v)
                    {
                        if (typeOfParam < 1 || typeOfParam > 4)
                        {
                            throw new java.lang.ArrayIndexOutOfBoundsException();
                        }
                        this._TabNbParams[typeOfParam - 1] = v;
                    }

                    public virtual void setMessageParam(int typeOfParam, int numParam, string s)
                    {
                        // The array is sized once, from the counts as they are at the first call.
                        // Counts changed later do not resize it, so all four must be set
                        // beforehand.
                        if (this._Parameters == null)
                        {
                            int count = 0;
                            count += this._TabNbParams[0];
                            count += this._TabNbParams[1];
                            count += this._TabNbParams[2];
                            count += this._TabNbParams[3];
                            // A negative total, for example counts {3,-5,0,0}, cannot size an
                            // array.
                            if (count < 0)
                            {
                                throw new java.lang.NegativeArraySizeException();
                            }
                            this._Parameters = new string[count];
                        }
                        if (typeOfParam < 1 || typeOfParam > 4)
                        {
                            throw new java.lang.ArrayIndexOutOfBoundsException();
                        }
                        if (numParam < 1)
                        {
                            throw new java.lang.ArrayIndexOutOfBoundsException();
                        }
                        if (numParam > this._TabNbParams[typeOfParam - 1])
                        {
                            throw new java.lang.ArrayIndexOutOfBoundsException();
                        }
                        // Uses the same flat index as getMessageParam, so a value stored at type 2
                        // parameter 1 is read back from the same slot.
                        int index = 0;
                        for (int i = 0; i < typeOfParam - 1; i++)
                        {
                            index += this._TabNbParams[i];
                        }
                        index = index + numParam - 1;
                        this._Parameters[index] = s;
                    }

                    [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
                    public override object MemberwiseClone()
                    {
                        ObjectImpl.clone(this);
                        return base.MemberwiseClone();
                    }
                }
            }
        }
    }
}
