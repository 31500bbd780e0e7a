/*
 * Declares the dispatch interface through which PageManagerClass is called: plain, transacted, RTL
 * and Daisy file creation and opening, file copy, delete and checks, and the about box. Results
 * come back as an IDispatch file object, a bool, a VARIANT or nothing, and the COM object behind
 * the interface produces every one of them. FHidden marks the interface as one not meant to be
 * shown to users in type-library browsers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace FILESYSTEMLib
{
    /// <summary>
    /// Dispatch-only interface (InterfaceIsIDispatch), so every call goes through IDispatch by DispId;
    /// the names and the order of members carry no binding weight, but the DispIds must match the
    /// coclass and the type library.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), Guid("AA3F43C1-1C3D-11D0-9EDD-444553540000"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport]
    public interface _DPageManager
    {
        /// <summary>
        /// The new file is returned as object over IDispatch, so its members are reached by late
        /// binding or by a cast to a known interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object CreateNewFile();
        /// <summary>
        /// The file name, password flag and read password appear in this order in every Open
        /// member, and IDispatch passes them by position.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object OpenFile([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object CreateNewFileTransacted();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object OpenFileTransacted([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void DefragmentFile([MarshalAs(UnmanagedType.BStr)] string filename);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object CreateNewRTLFile();
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object OpenRTLFile([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object CreateNewRTLFileTransacted();
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object OpenRTLFileTransacted([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        /// <summary>
        /// Folds the transacted and password choices of the separate create methods into two bools,
        /// with the password and the encryption scheme passed alongside.
        /// </summary>
        [DispId(10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object CreateNewFileEx(bool transacted, bool passwordProtected, [MarshalAs(UnmanagedType.BStr)] string password, [MarshalAs(UnmanagedType.IDispatch)] object encryptionScheme);
        /// <summary>
        /// No member carries id 11, so the numbering jumps from 10 to 12.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        bool IsNativeFile([MarshalAs(UnmanagedType.BStr)] string filename);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
        bool CopyFile([MarshalAs(UnmanagedType.BStr)] string src, [MarshalAs(UnmanagedType.BStr)] string dest);
        [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool DeleteFile([MarshalAs(UnmanagedType.BStr)] string doomedFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(15)]
        bool IsReadOnly([MarshalAs(UnmanagedType.BStr)] string filename);
        /// <summary>
        /// Struct marshalling on an object return yields a VARIANT, so the related files may arrive
        /// in any VARIANT form and need a runtime type check.
        /// </summary>
        [DispId(0x10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetRelatedFiles([MarshalAs(UnmanagedType.BStr)] string filename);
        [DispId(0x11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object CreateNewDaisyFile();
        /// <summary>
        /// level is passed through unchanged and its meaning is decided by the COM object, which
        /// reports the outcome only through the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x12)]
        bool SmokeTest([MarshalAs(UnmanagedType.BStr)] string filename, int level);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x13)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object OpenFileEx([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword, int flags);
        /// <summary>
        /// Uses the reserved negative id -552 that stands for the standard about box rather than a
        /// member-specific number.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(-552)]
        void AboutBox();
    }
}
