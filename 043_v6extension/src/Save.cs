/*
 * Provides a class implementing I_Save, with a single parameterless SaveProject method.
 */
using Selveto.ALB;

namespace v6extension {
    public class Save : I_Save
    {
        public bool SaveProject()
        {
            throw new System.Exception("The method or operation is not implemented.");
        }
    }
}
