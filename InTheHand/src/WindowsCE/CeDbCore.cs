/*
 * Declares the coredll CloseHandle import that Database uses to close handles.
 */
using System.Runtime.InteropServices;

namespace InTheHand.WindowsCE
{
    internal class CeDbCore
    {
        [DllImport("coredll.dll")]
        internal static extern bool CloseHandle(uint handle);
    }
}
