/*
 * Declares a licensed, creatable ActiveX control class that creates, opens, copies, deletes and
 * checks files, and raises a RequestPassword event. Every method is extern InternalCall and is
 * routed by the runtime to the COM object. File objects come back typed as object over IDispatch,
 * so callers reach them by late binding or a cast. Its DispIds match _DPageManager one for one, so
 * a change to either one has to be made in both.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace FILESYSTEMLib
{
    /// <summary>
    /// The ComSourceInterfaces string is a null-separated list ending in a double null that names
    /// _DPageManagerEvents as the event source, and FLicensed puts creation under the control's
    /// licensing.
    /// </summary>
    [ComSourceInterfaces("FILESYSTEMLib._DPageManagerEvents\0\0"), Guid("AA3F43C3-1C3D-11D0-9EDD-444553540000"), ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    public class PageManagerClass : _DPageManager, PageManager, _DPageManagerEvents_Event
    {
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object CreateNewFile();
        /// <summary>
        /// The Open variants share this file-name, flag and password triple, and OpenFileEx adds an
        /// int flags argument that the COM object interprets.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object OpenFile([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object CreateNewFileTransacted();
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object OpenFileTransacted([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)]
        public virtual extern void DefragmentFile([MarshalAs(UnmanagedType.BStr)] string filename);
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object CreateNewRTLFile();
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object OpenRTLFile([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        [DispId(8), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object CreateNewRTLFileTransacted();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(9)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object OpenRTLFileTransacted([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword);
        /// <summary>
        /// Takes the transacted and password choices as arguments, and accepts any IDispatch object
        /// as the encryption scheme.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object CreateNewFileEx(bool transacted, bool passwordProtected, [MarshalAs(UnmanagedType.BStr)] string password, [MarshalAs(UnmanagedType.IDispatch)] object encryptionScheme);
        /// <summary>
        /// Id 11 is skipped, so the ids go from 10 straight to 12.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        public virtual extern bool IsNativeFile([MarshalAs(UnmanagedType.BStr)] string filename);
        [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool CopyFile([MarshalAs(UnmanagedType.BStr)] string src, [MarshalAs(UnmanagedType.BStr)] string dest);
        [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool DeleteFile([MarshalAs(UnmanagedType.BStr)] string doomedFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(15)]
        public virtual extern bool IsReadOnly([MarshalAs(UnmanagedType.BStr)] string filename);
        /// <summary>
        /// UnmanagedType.Struct on an object return marshals a VARIANT, so callers must test the
        /// runtime type of the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetRelatedFiles([MarshalAs(UnmanagedType.BStr)] string filename);
        [DispId(0x11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object CreateNewDaisyFile();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x12)]
        public virtual extern bool SmokeTest([MarshalAs(UnmanagedType.BStr)] string filename, int level);
        [DispId(0x13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object OpenFileEx([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bPassword, [MarshalAs(UnmanagedType.BStr)] string sReadPassword, int flags);
        /// <summary>
        /// -552 is a reserved negative dispatch id that is used for the standard about box.
        /// </summary>
        [DispId(-552), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AboutBox();
        /// <summary>
        /// The runtime supplies the add and remove accessors, which connect the handler to the
        /// _DPageManagerEvents source through COM connection points.
        /// </summary>
        public virtual extern event _DPageManagerEvents_RequestPasswordEventHandler RequestPassword;
    }
}
