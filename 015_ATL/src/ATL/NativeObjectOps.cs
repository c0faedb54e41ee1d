/*
 * Four-byte sequential struct whose static helpers pass raw instance pointers to Module1 for
 * assignment and destruction.
 */
using System.Runtime.InteropServices;

namespace ATL
{
   [StructLayout(LayoutKind.Sequential, Size = 4)]
   internal struct NativeObjectOps
   {
       public static unsafe void Assign(NativeObjectOps* s, NativeObjectOps* t) 
       {
           // Both pointers are forwarded unchanged in the same order, s then t.
           Module1.doAssign(s, t);
       }
       public static unsafe void Destroy(NativeObjectOps* s) 
       {
           Module1.doDestroy(s);
       }
   }
}
