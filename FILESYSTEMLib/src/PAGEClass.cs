/*
 * Declares a creatable COM page class whose members move content into and out of a page: text
 * pictures, RTF, ASCII and XML text, WAV sound, form templates and JPEG images, plus
 * device-context and picture routes for a compressed text bitmap. Every member is extern with
 * InternalCall, so the runtime forwards each call to the COM object, which does all the work.
 * Content goes in as a file path string and comes back as a BSTR string. Nothing here enforces an
 * order between a To member and its From counterpart.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace FILESYSTEMLib
{
    /// <summary>
    /// ComImport with ClassInterface None lets new PAGEClass() create the COM object without
    /// generating a class interface, so calls bind through IPage and PAGE, and FCanCreate is what
    /// permits that creation.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("050E8A64-2100-11D0-9EDD-444553540000"), ClassInterface(ClassInterfaceType.None)]
    public class PAGEClass : IPage, PAGE
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x18)]
        public virtual extern void CopyTextPictureToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x19)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CopyTextPictureFromPage();
        [DispId(0x1a), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CopyRTFTextFromPage();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1b)]
        public virtual extern void CopyRTFTextToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        /// <summary>
        /// The device-context handle crosses as a plain int with no handle wrapper, so the caller
        /// must keep the DC valid for the length of the call.
        /// </summary>
        [DispId(0x1c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DecompressCPCTextBitmapToDC(int hDestDC);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1d)]
        public virtual extern void CompressCPCTextBitmapFromDC(int hSrcDC);
        /// <summary>
        /// DispId(30) is decimal and equals 0x1e, so it falls between 0x1d above and 0x1f below
        /// despite the mixed radix.
        /// </summary>
        [DispId(30), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void CopyASCIITextToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x1f)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CopyASCIITextFromPage();
        [DispId(0x20), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void CopyWAVSoundToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x21)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string UnpackWAVSoundFromPage();
        /// <summary>
        /// Ids jump from 0x21 to 0x24 here, and later to 40 (0x28), 0x2c and 0x31, and IDispatch
        /// binds by these exact numbers.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x24)]
        public virtual extern void DeleteTextPicture();
        /// <summary>
        /// The picture crosses as an OLE IPictureDisp interface pointer, and ComAliasName keeps the
        /// stdole type name.
        /// </summary>
        [DispId(0x25), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: ComAliasName("stdole.IPictureDisp"), MarshalAs(UnmanagedType.Interface)]
        public virtual extern stdole.IPictureDisp DecompressCPCTextBitmapToPicture();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x26)]
        public virtual extern void CompressCPCTextBitmapFromPicture([ComAliasName("stdole.IPictureDisp"), MarshalAs(UnmanagedType.Interface)] stdole.IPictureDisp pic);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(40)]
        public virtual extern void DeleteColorJPEG();
        [DispId(0x2c), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CopyXMLTextFromPage();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2d)]
        public virtual extern void CopyXMLTextToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [DispId(0x31), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void CopyFormTemplateToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [DispId(50), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CopyFormTemplateFromPage();
        /// <summary>
        /// Width and height come before the file name here, unlike the other To members, so the
        /// argument order differs.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x33)]
        public virtual extern void CopyJPEGToPage(int width, int height, [MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x34)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CopyJPEGFromPage();
    }
}
