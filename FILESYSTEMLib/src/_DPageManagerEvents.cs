/*
 * Declares the COM dispatch event interface through which the source asks the client for a
 * password.
 */
namespace FILESYSTEMLib
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security.Permissions;

    [ComImport, Guid("AA3F43C2-1C3D-11D0-9EDD-444553540000"), TypeLibType(TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DPageManagerEvents
    {
        /// <summary>
        /// Dispatch ID 1; the handler passes back a password or sets cancel through the
        /// by-reference arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void RequestPassword(int requestCount, [MarshalAs(UnmanagedType.BStr)] ref string password, ref bool cancel);
    }
}
