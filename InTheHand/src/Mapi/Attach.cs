/*
 * MapiProp wrapped around a native attachment pointer, adding no members of its own.
 */
using System;

namespace InTheHand.Mapi
{
    class Attach : MapiProp
    {
        internal Attach(IntPtr ptr) : base(ptr) { }
    }
}
