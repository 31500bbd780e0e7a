/*
 * Gives each creatable class of the component an interface name. These interfaces declare no
 * members, so calls resolve to the inherited interface, and creating through the interface name
 * instantiates the class named in its CoClass attribute. PageManager also inherits the event
 * interface, so one reference both calls methods and subscribes to RequestPassword.
 */
namespace FILESYSTEMLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Coclass interfaces: each carries the Guid of its default interface, and CoClass names the
    /// class that "new" on the interface creates.
    /// </summary>
    [ComImport, Guid("050E8A63-2100-11D0-9EDD-444553540000"), CoClass(typeof(PAGEClass))]
    public interface PAGE : IPage
    {
    }

    /// <summary>
    /// The only interface here with two bases: the dispatch interface for calls, and the event
    /// interface whose accessors carry RequestPassword subscriptions.
    /// </summary>
    [ComImport, Guid("AA3F43C1-1C3D-11D0-9EDD-444553540000"), CoClass(typeof(PageManagerClass))]
    public interface PageManager : _DPageManager, _DPageManagerEvents_Event
    {
    }

    /// <summary>
    /// Shares its Guid with IKESIFile, so a cast to either asks the COM object for the same
    /// interface.
    /// </summary>
    [ComImport, Guid("59D3CA20-1C5E-11D0-9EDD-444553540000"), CoClass(typeof(KESIFILEClass))]
    public interface KESIFILE : IKESIFile
    {
    }

    [ComImport, Guid("00BFCCC0-276E-11D0-9EDD-444553540000"), CoClass(typeof(SECTIONCOLLECTIONClass))]
    public interface SECTIONCOLLECTION : ISectionCollection
    {
    }

    [ComImport, Guid("050E8A61-2100-11D0-9EDD-444553540000"), CoClass(typeof(PAGECOLLECTIONClass))]
    public interface PAGECOLLECTION : IPageCollection
    {
    }

    /// <summary>
    /// The Guid matches IBookmarkCollection, while BOOKMARKCOLLECTIONClass carries a different
    /// Guid, its CLSID, which is used for creation.
    /// </summary>
    [ComImport, Guid("C147B260-DCE4-11D0-B5D2-00A0248C52EC"), CoClass(typeof(BOOKMARKCOLLECTIONClass))]
    public interface BOOKMARKCOLLECTION : IBookmarkCollection
    {
    }

    [ComImport, Guid("35FCB2C4-28FB-11D0-9EDD-444553540000"), CoClass(typeof(COLORPICTURECOLLECTIONClass))]
    public interface COLORPICTURECOLLECTION : IColorPictureCollection
    {
    }

    [ComImport, Guid("35FCB2C0-28FB-11D0-9EDD-444553540000"), CoClass(typeof(COLORPICTUREClass))]
    public interface COLORPICTURE : IColorPicture
    {
    }

    [ComImport, Guid("FC73432B-F19C-4FA6-857E-CD2E27C95881"), CoClass(typeof(ENVIRONMENTSETTINGCOLLECTIONClass))]
    public interface ENVIRONMENTSETTINGCOLLECTION : IEnvironmentSettingCollection
    {
    }

    [ComImport, Guid("15ABBEC0-126C-11D1-850A-444553540000"), CoClass(typeof(HIGHLIGHTCOLLECTIONClass))]
    public interface HIGHLIGHTCOLLECTION : IHighlightCollection
    {
    }

    /// <summary>
    /// Marks and environment settings have the same member shapes, but their different Guids mean
    /// each cast queries the COM object for its own interface.
    /// </summary>
    [ComImport, Guid("C0238B40-94B8-4076-982B-6BF6441C48D0"), CoClass(typeof(MARKSCOLLECTIONClass))]
    public interface MARKSCOLLECTION : IMarksCollection
    {
    }
}
