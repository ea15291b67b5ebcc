namespace CRVIEWER9Lib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Coclass interfaces: each carries the GUID of its default interface and names its coclass, so
    /// "new" on the interface creates the coclass.
    /// </summary>
    [Guid("04AA0267-F803-44DD-AA9B-D1265FCCF0F4")]
    [CoClass(typeof(CRCrystalReportViewerViewInfoClass))]
    [ComImport]
    public interface CRCrystalReportViewerViewInfo : ICrystalReportViewerViewInfo
    {
    }

    [Guid("75C66E65-8949-11D2-BF6D-00A0C9DA4FA2")]
    [CoClass(typeof(CRFieldsClass))]
    [ComImport]
    public interface CRFields : ICRFields
    {
    }

    /// <summary>
    /// The field object handed out by CRFields and IEnumCRFields. Its GUID is not in this library's
    /// declarations, so it is not marked ComImport; no member of it is called here.
    /// </summary>
    public interface CRField
    {
    }

    [Guid("75347085-7260-11D1-BE46-00A0C95A6A5C")]
    [CoClass(typeof(CRVEventInfoClass))]
    [ComImport]
    public interface CRVEventInfo : ICRVEventInfo
    {
    }

    [Guid("3C9EEBE5-09AB-4EBB-9B42-A25FD57F19C0")]
    [CoClass(typeof(CRViewer9Class))]
    [ComImport]
    public interface CRViewer9 : ICrystalReportViewer9, _ICRViewerEvents_Event
    {
    }

    /// <summary>
    /// The managed side of the viewer's event source. It declares no events: CRViewer9Class, which
    /// implements it, declares none, and an event added here needs a matching extern event there.
    /// </summary>
    public interface _ICRViewerEvents_Event
    {
    }

    [Guid("A0E5F37D-CA67-11D1-A817-00A0C92784CD")]
    [CoClass(typeof(ReportSourceRouterClass))]
    [ComImport]
    public interface ReportSourceRouter : ICrystalReportSourceRouter
    {
    }
}
