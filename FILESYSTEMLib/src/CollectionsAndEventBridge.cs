/*
 * Declares COM interop types for a document component: its collections (bookmarks, highlights,
 * colour pictures, settings, marks), the document-file interface, and a bridge from the
 * component's password-request event to .NET delegates. Calls on the interfaces are late-bound
 * through IDispatch, so each member's DispId, not its position, selects what the component runs.
 * The coclass types let .NET create the component's objects by CLSID. For events, the provider
 * finds the connection point on the first subscription and advises one sink helper per added
 * handler; the sink forwards RequestPassword to its delegate. Removing the last handler unadvises
 * it and releases the connection point, so the next add looks it up again.
 */
namespace FILESYSTEMLib {
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    /// <summary>
    /// Sink object handed to the component's connection point; the component calls RequestPassword
    /// on it, and each instance serves exactly one .NET handler.
    /// </summary>
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public sealed class _DPageManagerEvents_SinkHelper : _DPageManagerEvents {
        
        /// <summary>
        /// Handler this sink forwards to; stays null between Advise and assignment in
        /// add_RequestPassword, so early callbacks are ignored.
        /// </summary>
        public _DPageManagerEvents_RequestPasswordEventHandler m_RequestPasswordDelegate;
        
        /// <summary>
        /// Cookie returned by IConnectionPoint.Advise for this sink; remove_RequestPassword passes
        /// it to Unadvise, so it must be stored before any removal can run.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// password and cancel are passed by ref so values a handler writes to them flow back to the
        /// component that raised the event.
        /// </summary>
        public void RequestPassword(int requestCount, ref string password, ref bool cancel) {
            // Reading the field into a local once means a concurrent clear between the null check
            // and the call cannot cause a null invocation.
            _DPageManagerEvents_RequestPasswordEventHandler handler = this.m_RequestPasswordDelegate;
            // Null when no delegate has been attached yet; the call then returns without touching
            // password or cancel, leaving the component's values as they were.
            if ((handler != null)) {
                handler(requestCount, ref password, ref cancel);
            }
        }
        
        /// <summary>
        /// Internal so only the event provider creates sinks; the cookie is 0 until Advise supplies
        /// the real value.
        /// </summary>
        internal _DPageManagerEvents_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_RequestPasswordDelegate = null;
        }
    }

    internal sealed partial class _DPageManagerEvents_EventProvider : System.IDisposable, _DPageManagerEvents_Event {
        
        /// <summary>
        /// One sink per add_RequestPassword call, in add order; null before the first add and again
        /// after the last remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Connection point for the password event interface; null until Init runs and after the
        /// last handler is removed, which is the signal to re-run Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// COM object the provider was built for; kept for the provider's whole life so Init can be
        /// repeated after the connection point is released.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Looks up the event's connection point and starts an empty sink list; both fields are set
        /// together, so add and remove can rely on them being non-null at the same time.
        /// </summary>
        private void Init() {
            // Interface ID of the event interface whose connection point is requested; it must
            // match the component's outgoing interface or FindConnectionPoint fails.
            System.Guid g = typeof(_DPageManagerEvents).GUID;
            // Through the ComTypes interface a failing HRESULT surfaces as a COMException, which
            // propagates out of add_RequestPassword before any sink is created.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref g, out this.m_ConnectionPoint);
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        /// <summary>
        /// Each call advises a new sink, even for a handler already added, so adding the same
        /// handler twice makes it run twice per event until it is removed twice.
        /// </summary>
        public void add_RequestPassword(_DPageManagerEvents_RequestPasswordEventHandler handler) {
            _DPageManagerEvents_SinkHelper callbackObject;
            bool lockTaken = false;
            try {
                // The lockTaken overload sets lockTaken only once the lock is held, so the finally block
                // exits the monitor only if it was entered.
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // First subscription, or first after all handlers were removed; the lookup is
                // deferred to here so constructing the provider does no COM work.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                callbackObject = new _DPageManagerEvents_SinkHelper();
                // The sink is advised before its delegate is set; a callback arriving in that gap
                // finds a null delegate and does nothing.
                this.m_ConnectionPoint.Advise(callbackObject, out callbackObject.m_dwCookie);
                callbackObject.m_RequestPasswordDelegate = handler;
                // Added only after Advise succeeds, so a failing Advise leaves no sink in the list
                // and nothing for remove to unadvise.
                this.m_aEventSinkHelpers.Add(callbackObject);
            }
            finally {
                if (lockTaken) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// Removes the first sink whose delegate equals the handler; an unknown handler, or any
        /// call before the first add, changes nothing.
        /// </summary>
        public void remove_RequestPassword(_DPageManagerEvents_RequestPasswordEventHandler handler) {
            int index;
            int n;
            _DPageManagerEvents_SinkHelper sinkHelper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // Null before any add and after the last handler was removed, in which case there
                // is nothing to unadvise.
                if ((this.m_aEventSinkHelpers != null)) {
                    n = this.m_aEventSinkHelpers.Count;
                    for (index = 0; (index < n); index = (index + 1)) {
                        sinkHelper = ((_DPageManagerEvents_SinkHelper)(this.m_aEventSinkHelpers[index]));
                        // Delegate.Equals matches on target and method, so a new delegate built
                        // from the same instance method still finds the earlier sink.
                        if (((sinkHelper.m_RequestPasswordDelegate != null) 
                                    && sinkHelper.m_RequestPasswordDelegate.Equals(handler))) {
                            // Removed from the list before Unadvise, so if Unadvise throws, the
                            // sink is already out of the list while its COM connection may remain.
                            this.m_aEventSinkHelpers.RemoveAt(index);
                            this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // n is the count before RemoveAt, so n == 1 means the list is now
                            // empty; releasing the connection point here makes the next add call
                            // Init again.
                            if ((n == 1)) {
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Stops after one match: the loop bound n is stale after RemoveAt, and
                            // only one sink per call is meant to go.
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }
        
        /// <summary>
        /// The cast queries the COM object for IConnectionPointContainer and throws
        /// InvalidCastException if it does not implement it; the connection point itself is not
        /// looked up until the first add.
        /// </summary>
        public _DPageManagerEvents_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        public void Dispose() {
            typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    /// Creating this class asks COM for the object registered under this CLSID; it fails with a
    /// COMException if that class is not registered.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("C147B261-DCE4-11D0-B5D2-00A0248C52EC")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public class BOOKMARKCOLLECTIONClass : IBookmarkCollection, BOOKMARKCOLLECTION {
        
        /// <summary>
        /// The runtime supplies the body and forwards the call to the COM object; the returned
        /// dispatch pointer arrives as a .NET object wrapping it.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispIdAttribute(2)]
        public virtual extern object Item(int index);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispIdAttribute(3)]
        public virtual extern object Add();
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(4)]
        public virtual extern void Clear();
        
        /// <summary>
        /// Takes an int position, while Find takes a bookmark object and returns an int, so the two
        /// address entries in different ways.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(5)]
        public virtual extern void Remove(int nBookmarkNum);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(6)]
        public virtual extern void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewBookmark, int nBookmarkNum);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(8)]
        public virtual extern int Find([MarshalAs(UnmanagedType.IDispatch)] object BOOKMARK);
    }
    
    /// <summary>
    /// DefaultMember on Item lets callers that honour default members, such as VB, index the
    /// collection without naming Item.
    /// </summary>
    [ComImportAttribute()]
    [DefaultMemberAttribute("Item")]
    [GuidAttribute("35FCB2C5-28FB-11D0-9EDD-444553540000")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public class COLORPICTURECOLLECTIONClass : IColorPictureCollection, COLORPICTURECOLLECTION {
        
        /// <summary>
        /// DispId 0 is the IDispatch default member, matching the DefaultMember attribute on this
        /// type.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispIdAttribute(0)]
        public virtual extern object Item(int index);
    }
    
    [ComImportAttribute()]
    [GuidAttribute("35FCB2C1-28FB-11D0-9EDD-444553540000")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public class COLORPICTUREClass : IColorPicture, COLORPICTURE {
        
        /// <summary>
        /// The file name crosses as a BSTR and the component receives it as given; a .NET null
        /// string is passed as a null BSTR.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(3)]
        public virtual extern void CopyColorPictureToPage(
                    [MarshalAs(UnmanagedType.BStr)] 
                    string sTempFileName, 
                    bool bDeleteOnSave);
        
        /// <summary>
        /// The BSTR returned by the component is copied into a .NET string, and the native BSTR is
        /// freed by the marshaller.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispIdAttribute(4)]
        public virtual extern string CopyColorPictureFromPage();
    }
    
    [ComImportAttribute()]
    [DefaultMemberAttribute("Count")]
    [GuidAttribute("35114D60-BEAB-400D-BF4C-F7064963CC3D")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public class ENVIRONMENTSETTINGCOLLECTIONClass : IEnvironmentSettingCollection, ENVIRONMENTSETTINGCOLLECTION {
        
        /// <summary>
        /// Both defValue and the result cross as VARIANTs; a .NET null defValue is sent as an empty
        /// VARIANT.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispIdAttribute(1)]
        public virtual extern object Get([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object defValue);
        
        /// <summary>
        /// value is converted to a VARIANT by its .NET type, so e.g. an int arrives as a 4-byte
        /// integer and a string as a BSTR.
        /// </summary>
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(2)]
        public virtual extern void Set([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object value);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispIdAttribute(3)]
        public virtual extern string GetName(int index);
    }
    
    /// <summary>
    /// Mirrors the bookmark collection's layout with the same DispIds 2 to 6, so code written
    /// against one pattern carries over to the other.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("15ABBEC1-126C-11D1-850A-444553540000")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public class HIGHLIGHTCOLLECTIONClass : IHighlightCollection, HIGHLIGHTCOLLECTION {
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispIdAttribute(2)]
        public virtual extern object Item(int index);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispIdAttribute(3)]
        public virtual extern object Add();
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(4)]
        public virtual extern void Clear();
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(5)]
        public virtual extern void Remove(int nHighlightNum);
        
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispIdAttribute(6)]
        public virtual extern void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewHighlight, int nHighlightNum);
    }
    
    /// <summary>
    /// As an IDispatch interface, each call goes through IDispatch::Invoke with the member's
    /// DispId, so renaming or reordering members is harmless but changing a DispId calls a
    /// different member.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("C147B260-DCE4-11D0-B5D2-00A0248C52EC")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface IBookmarkCollection {
        /// <summary>
        /// BOOKMARKCOLLECTIONClass repeats these DispIds; if one changes here, it must change there
        /// as well, or the two paths will reach different members.
        /// </summary>
        [DispIdAttribute(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object Item(int index);
        
        [DispIdAttribute(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object Add();
        
        [DispIdAttribute(4)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Clear();
        
        [DispIdAttribute(5)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Remove(int nBookmarkNum);
        
        [DispIdAttribute(6)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewBookmark, int nBookmarkNum);
        
        [DispIdAttribute(8)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Find([MarshalAs(UnmanagedType.IDispatch)] object BOOKMARK);
    }
    
    /// <summary>
    /// Only indexed access is declared; the DispId 0 Item is what a plain index on the COM object
    /// resolves to.
    /// </summary>
    [ComImportAttribute()]
    [DefaultMemberAttribute("Item")]
    [GuidAttribute("35FCB2C4-28FB-11D0-9EDD-444553540000")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface IColorPictureCollection {
        [DispIdAttribute(0)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object Item(int index);
    }
    
    /// <summary>
    /// The colour-picture object moves picture data as file names: one method takes a file name and
    /// a flag, and the other returns a file name as a BSTR.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("35FCB2C0-28FB-11D0-9EDD-444553540000")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface IColorPicture {
        [DispIdAttribute(3)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CopyColorPictureToPage([MarshalAs(UnmanagedType.BStr)] string sTempFileName, bool bDeleteOnSave);
        
        [DispIdAttribute(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string CopyColorPictureFromPage();
    }
    
    /// <summary>
    /// Same member shape and DispIds as IMarksCollection: VARIANT get with default, VARIANT set,
    /// and name lookup by int index.
    /// </summary>
    [DefaultMemberAttribute("Count")]
    [GuidAttribute("FC73432B-F19C-4FA6-857E-CD2E27C95881")]
    [ComImportAttribute()]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface IEnvironmentSettingCollection {
        /// <summary>
        /// The component decides what to return when Name is unknown; defValue is passed along with
        /// every call so the component can answer with it.
        /// </summary>
        [DispIdAttribute(1)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object Get([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object defValue);
        
        [DispIdAttribute(2)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Set([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object value);
        
        [DispIdAttribute(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetName(int index);
    }
    
    /// <summary>
    /// Dispatch interface for highlights; entries are addressed by int position in Item, Remove and
    /// Insert.
    /// </summary>
    [ComImportAttribute()]
    [GuidAttribute("15ABBEC0-126C-11D1-850A-444553540000")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface IHighlightCollection {
        [DispIdAttribute(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object Item(int index);
        
        [DispIdAttribute(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object Add();
        
        [DispIdAttribute(4)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Clear();
        
        [DispIdAttribute(5)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Remove(int nHighlightNum);
        
        [DispIdAttribute(6)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Insert([MarshalAs(UnmanagedType.IDispatch)] object pNewHighlight, int nHighlightNum);
    }
    
    /// <summary>
    /// Document-file interface; methods take file names and folders as BSTRs, other file objects as
    /// IDispatch, and named images by name or by int index.
    /// </summary>
    [GuidAttribute("59D3CA20-1C5E-11D0-9EDD-444553540000")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImportAttribute()]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface IKESIFile {
        [DispIdAttribute(1)]
        object RootSection {
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispIdAttribute(11)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SaveFile();
        
        [DispIdAttribute(12)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object FindSectionByFullName([MarshalAs(UnmanagedType.BStr)] string sFullName);
        
        [DispIdAttribute(13)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object FindPageByFullName([MarshalAs(UnmanagedType.BStr)] string sFullName);
        
        [DispIdAttribute(14)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Flush();
        
        /// <summary>
        /// Reads from a named file at an int page number and returns a bool; no state of this file
        /// object is passed in except through the component.
        /// </summary>
        [DispIdAttribute(15)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool TIFFBlackIsZero([MarshalAs(UnmanagedType.BStr)] string sFileName, int nPageNum);
        
        [DispIdAttribute(16)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SaveFileAsynch();
        
        /// <summary>
        /// Copy and Append take another file object as an IDispatch pointer, so the argument must
        /// expose IDispatch to COM.
        /// </summary>
        [DispIdAttribute(18)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Copy([MarshalAs(UnmanagedType.IDispatch)] object sourceFile);
        
        [DispIdAttribute(21)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Append([MarshalAs(UnmanagedType.IDispatch)] object sourceFile);
        
        [DispIdAttribute(24)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetDiagram([MarshalAs(UnmanagedType.BStr)] string sFileName, bool bDeleteFile);
        
        [DispIdAttribute(25)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetDiagram();
        
        [DispIdAttribute(26)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Close();
        
        /// <summary>
        /// Name-to-index lookup; GetNamedImage and DeleteNamedImage then take the int rather than
        /// the name.
        /// </summary>
        [DispIdAttribute(27)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetNamedImageIndex([MarshalAs(UnmanagedType.BStr)] string sImageName);
        
        /// <summary>
        /// Takes both the image's name and a file path, and returns an int from the component.
        /// </summary>
        [DispIdAttribute(28)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int AddNamedImage([MarshalAs(UnmanagedType.BStr)] string sImageName, [MarshalAs(UnmanagedType.BStr)] string sFilePath);
        
        [DispIdAttribute(29)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetNamedImage(int imgIdx);
        
        [DispIdAttribute(30)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DeleteNamedImage(int imgIdx);
        
        [DispIdAttribute(31)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DeleteAllNamedImages();
        
        /// <summary>
        /// The folder name is passed as a BSTR; the interface declares no return value, so failures
        /// can only surface as COM exceptions.
        /// </summary>
        [DispIdAttribute(32)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SaveAsEPUBFolder([MarshalAs(UnmanagedType.BStr)] string sFolderName);
        
        [DispIdAttribute(42)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SetDiagramMap([MarshalAs(UnmanagedType.BStr)] string sFileName);
    }
    
    /// <summary>
    /// Same member shape and DispIds as IEnvironmentSettingCollection, but a distinct interface ID,
    /// so a cast between them queries the COM object for a different interface.
    /// </summary>
    [DefaultMemberAttribute("Count")]
    [GuidAttribute("C0238B40-94B8-4076-982B-6BF6441C48D0")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComImportAttribute()]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FDispatchable)]
    public interface IMarksCollection {
        /// <summary>
        /// Returns a VARIANT, so the .NET type of the result follows the VARIANT type the component
        /// chooses for that name.
        /// </summary>
        [DispIdAttribute(1)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        object Get([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object defValue);
        
        [DispIdAttribute(2)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Set([MarshalAs(UnmanagedType.BStr)] string Name, [MarshalAs(UnmanagedType.Struct)] object value);
        
        [DispIdAttribute(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetName(int index);
    }
}
