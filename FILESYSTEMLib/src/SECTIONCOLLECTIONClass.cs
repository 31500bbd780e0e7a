/*
 * Declares a creatable COM collection of sections that returns items by index and adds, clears,
 * removes and inserts them, with each call forwarded by the runtime to the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace FILESYSTEMLib
{
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("00BFCCC1-276E-11D0-9EDD-444553540000")]
    public class SECTIONCOLLECTIONClass : ISectionCollection, SECTIONCOLLECTION
    {
        /// <summary>
        /// Ids start at 2, and items come back as IDispatch objects, the same form in which Insert
        /// takes a section along with its position.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Item(int index);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public virtual extern object Add();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)]
        public virtual extern void Clear();
        [DispId(5), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Remove(int nSectionNum);
        [DispId(6), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewSection, int nSectionNum);
    }
}
