/*
 * Declares managed bindings for a COM automation server: three dispatch-only interfaces and three
 * creatable classes whose extern members the runtime forwards to the server object. Each call is
 * late-bound through IDispatch::Invoke with the DispId on the member, so those numbers, not
 * declaration order, decide which server method runs, and each must match the server's type
 * library. Collection and file members hand back plain IDispatch objects, which a caller uses
 * late-bound or casts to one of the interfaces here. Strings cross as BSTRs that the marshaler
 * converts and frees. Creating one of the classes with new asks COM to create the object for its
 * class GUID, so the server must be available to COM at run time.
 */
namespace FILESYSTEMLib
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dispatch-only interface: the runtime queries the object for this GUID and then issues every
    /// call through IDispatch::Invoke. Only each member's DispId and parameter marshaling must
    /// match the server. Members may be reordered freely, but changing a DispId sends the call to a
    /// different server method.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("050E8A63-2100-11D0-9EDD-444553540000")]
    public interface IPage
    {
        /// <summary>
        /// The MethodImpl flags leave no managed body, and the runtime supplies the call path. The
        /// string crosses as a BSTR and the bool, by COM interop's default, as a VARIANT_BOOL. The
        /// other Copy...ToPage members take the same path-and-flag pair.
        /// </summary>
        [DispId(24), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CopyTextPictureToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        /// <summary>
        /// The marshaler converts the returned BSTR into a managed string and frees the native
        /// copy, so the caller is left holding no native memory.
        /// </summary>
        [DispId(25), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CopyTextPictureFromPage();
        /// <summary>
        /// DispIds here mix decimal and hexadecimal. 0x1a is 26, which directly follows 25 on the
        /// member above, so this run of numbers goes from 24 to 0x21 (33) without a gap.
        /// </summary>
        [DispId(0x1a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CopyRTFTextFromPage();
        [DispId(0x1b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CopyRTFTextToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        /// <summary>
        /// The device context handle crosses as a 32-bit int, not an IntPtr, so a caller converts
        /// its handle value to int before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1c)]
        void DecompressCPCTextBitmapToDC(int hDestDC);
        [DispId(0x1d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CompressCPCTextBitmapFromDC(int hSrcDC);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30)]
        void CopyASCIITextToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [DispId(0x1f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CopyASCIITextFromPage();
        [DispId(0x20), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CopyWAVSoundToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x21)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string UnpackWAVSoundFromPage();
        /// <summary>
        /// After 0x21 the numbering jumps to 0x24 (36). No member of this interface uses 34 or 35,
        /// nor the later gaps at 39, 41 to 43 and 46 to 48.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x24)]
        void DeleteTextPicture();
        /// <summary>
        /// The picture comes back as an interface pointer typed stdole.IPictureDisp, which the
        /// runtime wraps in a callable wrapper. ComAliasName only records the type-library name and
        /// does not change how the value is marshaled.
        /// </summary>
        [DispId(0x25), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [return: ComAliasName("stdole.IPictureDisp")]
        stdole.IPictureDisp DecompressCPCTextBitmapToPicture();
        /// <summary>
        /// Takes a picture as an IPictureDisp interface pointer, so the argument must be an object
        /// that exposes that interface.
        /// </summary>
        [DispId(0x26), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CompressCPCTextBitmapFromPicture([MarshalAs(UnmanagedType.Interface), ComAliasName("stdole.IPictureDisp")] stdole.IPictureDisp pic);
        [DispId(40), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DeleteColorJPEG();
        [DispId(0x2c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CopyXMLTextFromPage();
        [DispId(0x2d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CopyXMLTextToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x31)]
        void CopyFormTemplateToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(50)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CopyFormTemplateFromPage();
        /// <summary>
        /// Unlike the other ...ToPage members, width and height come first, ahead of the path and
        /// the delete flag, and positional callers must keep that order.
        /// </summary>
        [DispId(0x33), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CopyJPEGToPage(int width, int height, [MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x34)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CopyJPEGFromPage();
    }

    /// <summary>
    /// Same dispatch-only pattern as IPage, with members on DispIds 2 through 7.
    /// PAGECOLLECTIONClass repeats exactly these numbers, so a call through either type reaches the
    /// same server method.
    /// </summary>
    [ComImport, Guid("050E8A61-2100-11D0-9EDD-444553540000"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface IPageCollection
    {
        /// <summary>
        /// Returns a bare IDispatch object. A cast of the result to a typed interface succeeds only
        /// if the server object answers QueryInterface for that interface's GUID.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item(int index);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        void Clear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        void Remove(int nPageNum);
        /// <summary>
        /// The object to insert travels to the server as an IDispatch pointer, followed by the int
        /// position.
        /// </summary>
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewPage, int nPageNum);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        void MovePage(int nPageNum, int nNewPageNum);
    }

    /// <summary>
    /// Has the same Item, Add, Clear, Remove and Insert shape as IPageCollection, on DispIds 2
    /// through 6, with no MovePage. Its own GUID keeps it a distinct interface for QueryInterface.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("00BFCCC0-276E-11D0-9EDD-444553540000"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ISectionCollection
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item(int index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Add();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        void Clear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        void Remove(int nSectionNum);
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewSection, int nSectionNum);
    }

    /// <summary>
    /// ComImport together with FCanCreate makes this a creatable class: new KESIFILEClass() asks
    /// COM to create the object registered under this class GUID. With ClassInterfaceType.None no
    /// class interface is generated, so callers reach the members through the listed interfaces or
    /// through these extern declarations.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("59D3CA21-1C5E-11D0-9EDD-444553540000"), ClassInterface(ClassInterfaceType.None)]
    public class KESIFILEClass : IKESIFile, KESIFILE
    {
        /// <summary>
        /// Read-only property on DispId 1. Its getter returns an IDispatch object wrapped by the
        /// runtime, and this file declares no setter.
        /// </summary>
        [DispId(1)]
        public virtual extern object RootSection
        {
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        /// <summary>
        /// SaveFile on DispId 11 and SaveFileAsynch on 0x10 (16) are separate server methods, each
        /// reached only through its own DispId.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(11)]
        public virtual extern void SaveFile();
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object FindSectionByFullName([MarshalAs(UnmanagedType.BStr)] string sFullName);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(13)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object FindPageByFullName([MarshalAs(UnmanagedType.BStr)] string sFullName);
        [DispId(14), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Flush();
        /// <summary>
        /// The file name crosses as a BSTR and the page number as an int. The bool result comes
        /// back from a VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(15)]
        public virtual extern bool TIFFBlackIsZero([MarshalAs(UnmanagedType.BStr)] string sFileName, int nPageNum);
        [DispId(0x10), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SaveFileAsynch();
        /// <summary>
        /// Copy on 0x12 (18) and Append on 0x15 (21) both take another object as an IDispatch
        /// pointer, so the source can be any COM object that exposes IDispatch.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)]
        public virtual extern void Copy([MarshalAs(UnmanagedType.IDispatch)] object sourceFile);
        [DispId(0x15), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Append([MarshalAs(UnmanagedType.IDispatch)] object sourceFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x18)]
        public virtual extern void SetDiagram([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bDeleteFile);
        [DispId(0x19), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDiagram();
        [DispId(0x1a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Close();
        [DispId(0x1b), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetNamedImageIndex([MarshalAs(UnmanagedType.BStr)] string sImageName);
        /// <summary>
        /// Both strings cross as BSTRs and the int result comes straight from the server.
        /// GetNamedImageIndex above and this member share that int return type.
        /// </summary>
        [DispId(0x1c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int AddNamedImage([MarshalAs(UnmanagedType.BStr)] string sImageName, [MarshalAs(UnmanagedType.BStr)] string sFilePath);
        [DispId(0x1d), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetNamedImage(int imgIdx);
        [DispId(30), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DeleteNamedImage(int imgIdx);
        [DispId(0x1f), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DeleteAllNamedImages();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x20)]
        public virtual extern void SaveAsEPUBFolder([MarshalAs(UnmanagedType.BStr)] string sFolderName);
        /// <summary>
        /// The DispId jumps here from 0x20 (32) on the member above to 0x2a (42).
        /// </summary>
        [DispId(0x2a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SetDiagramMap([MarshalAs(UnmanagedType.BStr)] string sFileName);
    }

    /// <summary>
    /// DefaultMember names Count as the member a late-bound caller reaches when it gives no member
    /// name. The other attributes make this a creatable class, as with KESIFILEClass.
    /// </summary>
    [ComImport, Guid("C9AA046E-684F-4918-8072-8F69E67E2D15"), DefaultMember("Count"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class MARKSCOLLECTIONClass : IMarksCollection, MARKSCOLLECTION
    {
        /// <summary>
        /// UnmanagedType.Struct on an object parameter or result marshals it as a VARIANT. So
        /// defValue and the result can be any VARIANT-compatible value, such as a string, a number
        /// or null, and the managed type of the result follows the VARIANT type the server returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Get([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object defValue);
        /// <summary>
        /// The value also crosses as a VARIANT, and Name crosses as a BSTR, matching the Get member
        /// above.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        public virtual extern void Set([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object value);
        /// <summary>
        /// Takes an int index and returns a BSTR, which the marshaler turns into a managed string
        /// and frees.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName(int index);
    }

    /// <summary>
    /// Creatable class that repeats IPageCollection's members one for one on DispIds 2 through 7.
    /// Calls through an instance of this class and calls through that interface therefore reach the
    /// same server methods.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("050E8A62-2100-11D0-9EDD-444553540000")]
    public class PAGECOLLECTIONClass : IPageCollection, PAGECOLLECTION
    {
        /// <summary>
        /// Like the interface's Item, this returns a bare IDispatch object that the runtime wraps
        /// before handing it back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Item(int index);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Add();
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Clear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        public virtual extern void Remove(int nPageNum);
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewPage, int nPageNum);
        [DispId(7), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void MovePage(int nPageNum, int nNewPageNum);
    }
}
