/*
 * Managed delegate for the RequestPassword event; the password travels as a BSTR by reference.
 */
namespace FILESYSTEMLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DPageManagerEvents_RequestPasswordEventHandler(int requestCount, [MarshalAs(UnmanagedType.BStr)] ref string password, ref bool cancel);
}
