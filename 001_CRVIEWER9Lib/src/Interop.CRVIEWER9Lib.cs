/*
 * Declares managed wrappers for a COM viewer component so that .NET code can create its coclasses
 * and call their methods. Each class marked ComImport is created from its Guid, which acts as the
 * COM class id. Its extern members have no managed body: the runtime forwards each call to the
 * matching native interface and raises a failure HRESULT as an exception. The interfaces fix the
 * vtable order and dispatch ids those calls depend on, and the enums give names to integer codes.
 * Strings cross as BSTRs, and object arguments and results cross as VARIANTs.
 */
namespace CRVIEWER9Lib
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Security;

    /// <summary>
    /// Creatable coclass whose instance is made by the native COM class registered under this Guid.
    /// With ClassInterface None no class interface is generated, so its three extern members are
    /// reached by implementing ICrystalReportViewerViewInfo, and each call goes to the native
    /// object.
    /// </summary>
    [Guid("6197C192-EAD6-44F8-9A21-964E97249F4D")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class CRCrystalReportViewerViewInfoClass : ICrystalReportViewerViewInfo, CRCrystalReportViewerViewInfo
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetReportName();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetSubreportName();
        /// <summary>
        /// The VARIANT result becomes an object whose runtime type depends on what the native call
        /// stored; a SAFEARRAY inside it arrives as a managed array, so check the type before
        /// casting.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern object GetGroupPath();
    }

    /// <summary>
    /// The values are written out explicitly, so reordering the members does not change the integer
    /// behind any name.
    /// </summary>
    public enum CRDrillType
    {
        crDrillOnGroup = 0,
        crDrillOnGroupTree = 1,
        crDrillOnGraph = 2,
        crDrillOnMap = 3,
        crDrillOnSubreport = 4
    }

    /// <summary>
    /// crInt8 through crString run from 0 to 9 with no gaps. crUnknownFieldType sits apart at 255,
    /// the largest value a byte holds, so a range check over 0..9 excludes it.
    /// </summary>
    public enum CRFieldType
    {
        crInt8 = 0,
        crInt16 = 1,
        crInt32 = 2,
        crNumber = 3,
        crCurrency = 4,
        crBoolean = 5,
        crDate = 6,
        crTime = 7,
        crDateTime = 8,
        crString = 9,
        crUnknownFieldType = 255
    }

    /// <summary>
    /// Creatable collection coclass. Its GetItem, GetCount, EnumCRFields and GetSelectedFieldIndex
    /// implement the IUnknown-based ICollectCRFields, while GetEnumerator implements the dual
    /// ICRFields so foreach can walk the same object.
    /// </summary>
    [Guid("75C66E66-8949-11D2-BF6D-00A0C9DA4FA2")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class CRFieldsClass : ICRFields, CRFields, ICollectCRFields, IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard new-enumerator id, and the custom marshaler wraps the
        /// IEnumVARIANT the native object returns as an IEnumerator. foreach therefore pulls items
        /// across COM one at a time. TypeLibFunc(1) marks the member restricted in type-library
        /// terms.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [DispId(-4), TypeLibFunc(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern IEnumerator GetEnumerator();
        /// <summary>
        /// Any range check on Index happens inside the native object; a failure HRESULT it returns
        /// reaches the caller as a COMException.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CRField GetItem([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetCount();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumCRFields EnumCRFields();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetSelectedFieldIndex();
    }

    /// <summary>
    /// Four consecutive codes, 0 to 3. crLoadingNothing is 0, which is also what
    /// default(CRLoadingType) yields.
    /// </summary>
    public enum CRLoadingType
    {
        crLoadingNothing = 0,
        crLoadingPages = 1,
        crLoadingTotaller = 2,
        crLoadingQueryInfo = 3
    }

    /// <summary>
    /// Codes fall into three blocks: 0 to 9 for the names ending in FieldType, 100 to 117 for the
    /// object names, and 200 to 206 for the section names. A block can therefore be tested with a
    /// simple range comparison.
    /// </summary>
    public enum CRObjectType
    {
        crUnknownFieldDefType = 0,
        crDatabaseFieldType = 1,
        crOLAPDimensionFieldType = 2,
        crOLAPDataFieldType = 3,
        crOLAPCrossTabFieldType = 4,
        crFormulaFieldType = 5,
        crSummaryFieldType = 6,
        crSpecialVarFieldType = 7,
        crGroupNameFieldType = 8,
        crPromptingVarFieldType = 9,
        /// <summary>
        /// Hex and decimal literals are mixed, but the run has no gaps: crOLEObject 0x65 is 101,
        /// crCrossTab 110 is 0x6e, and crOLAPMap 0x75 closes the block at 117.
        /// </summary>
        crText = 100,
        crOLEObject = 0x65,
        crSubreport = 0x66,
        crBitmap = 0x67,
        crBlob = 0x68,
        crLine = 0x69,
        crBox = 0x6a,
        crGroupChart = 0x6b,
        crCrosstabChart = 0x6c,
        crDetailChart = 0x6d,
        crCrossTab = 110,
        crGraphic = 0x6f,
        crOOPSubreport = 0x70,
        crOLAPChart = 0x71,
        crGroupMap = 0x72,
        crCrosstabMap = 0x73,
        crDetailMap = 0x74,
        crOLAPMap = 0x75,
        /// <summary>
        /// 0xc9 is 201 and 0xce is 206, so the seven section codes are exactly 200 through 206.
        /// </summary>
        crGroupHeaderSection = 200,
        crGroupFooterSection = 0xc9,
        crDetailSection = 0xca,
        crReportHeaderSection = 0xcb,
        crReportFooterSection = 0xcc,
        crPageHeaderSection = 0xcd,
        crPageFooterSection = 0xce
    }

    /// <summary>
    /// Values are sparse: 0 to 3, then 10 to 13, then 99 alone. Casting an integer such as 5 gives
    /// an unnamed value that Enum.IsDefined rejects.
    /// </summary>
    public enum CRTrackCursor
    {
        crDefaultCursor = 0,
        crArrowCursor = 1,
        crCrossCursor = 2,
        crIBeamCursor = 3,
        crNoCursor = 10,
        crWaitCursor = 11,
        crAppStartingCursor = 12,
        crHelpCursor = 13,
        crMagnifyCursor = 99
    }

    /// <summary>
    /// Creatable coclass with a single member, GetFields, which implements ICRVEventInfo at
    /// dispatch id 6.
    /// </summary>
    [Guid("75347086-7260-11D1-BE46-00A0C95A6A5C")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class CRVEventInfoClass : ICRVEventInfo, CRVEventInfo
    {
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern object GetFields();
    }

    /// <summary>
    /// Besides the viewer methods, the class implements _ICRViewerEvents_Event, and
    /// ComSourceInterfaces names _ICRViewerEvents as its event source. The attribute string is a
    /// null-separated list ended by a double null, hence the trailing \0\0. Adding a handler to one
    /// of those events makes the runtime connect a sink to the native connection point.
    /// </summary>
    [Guid("2DEF4530-8CE6-41C9-84B6-A54536C90213")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComSourceInterfaces("CRVIEWER9Lib._ICRViewerEvents\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class CRViewer9Class : ICrystalReportViewer9, CRViewer9, _ICRViewerEvents_Event
    {
        /// <summary>
        /// Each DispId here equals the one on ICrystalReportViewer9, though sometimes written in
        /// another base: 265 is 0x109, 350 is 0x15e, 360 is 0x168 and 400 is 0x190. The ids must
        /// stay identical so that late-bound callers reach the same members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(265)]
        public virtual extern void ViewReport();
        /// <summary>
        /// Index crosses as a VARIANT, so the caller may pass an int, a string or another
        /// VARIANT-compatible type; which types are accepted is decided natively.
        /// </summary>
        [DispId(0x15c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ActivateView([MarshalAs(UnmanagedType.Struct), In] object Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15d)]
        public virtual extern void AddView([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(350)]
        public virtual extern void CloseView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// Unlike ActivateView and CloseView, which take a VARIANT, GetViewPath takes a short, so
        /// its index is limited to -32768..32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15f)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetViewPath([In] short Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x160)]
        public virtual extern void PrintReport();
        [DispId(0x161), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Refresh();
        [DispId(0x162), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SearchForText([In, MarshalAs(UnmanagedType.BStr)] string Text);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x163)]
        public virtual extern void ShowFirstPage();
        [DispId(0x164), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowNextPage();
        [DispId(0x165), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ShowPreviousPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x166)]
        public virtual extern void ShowLastPage();
        /// <summary>
        /// ShowNthPage takes a short while GetCurrentPageNumber returns an int. Check a page number
        /// above 32767 before narrowing it: in an unchecked context 32768 wraps to -32768.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x167)]
        public virtual extern void ShowNthPage([In] short PageNumber);
        [DispId(360), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Zoom([In] short ZoomLevel);
        [DispId(0x169), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GetCurrentPageNumber();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16a)]
        public virtual extern void ShowGroup([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        [DispId(0x170), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SearchByFormula([MarshalAs(UnmanagedType.BStr)] string formula);
        /// <summary>
        /// Two strings come back, one as the return value and one through pTabName, each converted
        /// from a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x171)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetViewName([MarshalAs(UnmanagedType.BStr), Out] out string pTabName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(400)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetGroup();
        /// <summary>
        /// Returns nothing itself; both results are written to the out parameters by the native
        /// call. The bool uses the COM interop default, VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x191)]
        public virtual extern void GetLastPageNumber(out int pageN, out bool lastPageKnown);
        /// <summary>
        /// refreshServerData is marshaled as a VARIANT_BOOL, the COM interop default for bool, so
        /// true crosses as -1 and false as 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x192)]
        public virtual extern void RefreshEx([In] bool refreshServerData);
    }

    /// <summary>
    /// Dual interface derived from IEnumerable. It redeclares GetEnumerator with new so that
    /// dispatch id -4 and the enumerator marshaler apply to the member the runtime binds.
    /// </summary>
    [Guid("75C66E65-8949-11D2-BF6D-00A0C9DA4FA2")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface ICRFields : IEnumerable
    {
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4), TypeLibFunc(1)]
        new IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Dual interface with one member at dispatch id 6, implemented by CRVEventInfoClass.GetFields
    /// with the same id and VARIANT return.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("75347085-7260-11D1-BE46-00A0C95A6A5C")]
    [ComImport]
    public interface ICRVEventInfo
    {
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(6)]
        object GetFields();
    }

    /// <summary>
    /// IUnknown-only interface: calls go by vtable slot, so these four declarations must keep their
    /// order. Swapping two of them would send each call to the other's native method.
    /// </summary>
    [Guid("81CBB971-8E0A-11D2-BF71-00A0C9DA4FA2")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComImport]
    public interface ICollectCRFields
    {
        /// <summary>
        /// The runtime hides each method's HRESULT: success returns normally and failure is thrown.
        /// The declared return type is filled from the native method's final out parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CRField GetItem([In] int Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetCount();
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        IEnumCRFields EnumCRFields();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetSelectedFieldIndex();
    }

    /// <summary>
    /// Hidden IUnknown interface that pairs a count with an enumerator; calls go by slot, so the
    /// two members must keep this order.
    /// </summary>
    [Guid("3DCC8FB1-C434-11D1-A817-00A0C92784CD")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FHidden)]
    [ComImport]
    public interface ICrystalReportSourcePackage
    {
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        IEnumCrystalReportSource EnumCrystalReportSource();
        /// <summary>
        /// The count comes back through an out int rather than a return value; both forms produce
        /// the same native signature.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetCount(out int plCount);
    }

    /// <summary>
    /// Dual interface whose only member takes a plain IUnknown, so any COM-visible object can be
    /// passed; acceptance is decided by the native object.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("A0E5F37D-CA67-11D1-A817-00A0C92784CD")]
    [ComImport]
    public interface ICrystalReportSourceRouter
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddReport([MarshalAs(UnmanagedType.IUnknown)] object pUnknown);
    }

    /// <summary>
    /// Dual interface of the viewer coclass. Early-bound calls use the vtable order of these
    /// declarations and late-bound calls use the DispIds, so both the order and the ids must be
    /// preserved when editing.
    /// </summary>
    [Guid("3C9EEBE5-09AB-4EBB-9B42-A25FD57F19C0")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface ICrystalReportViewer9
    {
        /// <summary>
        /// Dispatch ids climb from 0x15c to 0x16a, jump to 0x170 and 0x171, then run 0x190 to
        /// 0x192. A new member that reused one of them would clash for late-bound lookup.
        /// </summary>
        [DispId(0x109), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ViewReport();
        [DispId(0x15c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ActivateView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15d)]
        void AddView([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        [DispId(350), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CloseView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        [DispId(0x15f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetViewPath([In] short Index);
        [DispId(0x160), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PrintReport();
        [DispId(0x161), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Refresh();
        [DispId(0x162), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SearchForText([In, MarshalAs(UnmanagedType.BStr)] string Text);
        [DispId(0x163), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowFirstPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x164)]
        void ShowNextPage();
        [DispId(0x165), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowPreviousPage();
        [DispId(0x166), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowLastPage();
        [DispId(0x167), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowNthPage([In] short PageNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(360)]
        void Zoom([In] short ZoomLevel);
        [DispId(0x169), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int GetCurrentPageNumber();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16a)]
        void ShowGroup([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        /// <summary>
        /// formula has no In attribute, but a by-value string is marshaled in only by default, so
        /// it behaves like SearchForText's argument.
        /// </summary>
        [DispId(0x170), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SearchByFormula([MarshalAs(UnmanagedType.BStr)] string formula);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x171)]
        string GetViewName([MarshalAs(UnmanagedType.BStr), Out] out string pTabName);
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(400)]
        object GetGroup();
        [DispId(0x191), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GetLastPageNumber(out int pageN, out bool lastPageKnown);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x192)]
        void RefreshEx([In] bool refreshServerData);
    }

    /// <summary>
    /// IUnknown interface implemented by CRCrystalReportViewerViewInfoClass. GetGroupPath uses the
    /// same VARIANT marshaling as the GroupPath arguments of AddView and ShowGroup.
    /// </summary>
    [Guid("04AA0267-F803-44DD-AA9B-D1265FCCF0F4")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComImport]
    public interface ICrystalReportViewerViewInfo
    {
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetReportName();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSubreportName();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetGroupPath();
    }

    /// <summary>
    /// Follows the usual COM enumerator shape of Next, Skip, Reset and Clone, bound by vtable slot,
    /// so the declaration order must match the native one.
    /// </summary>
    [Guid("9E088781-8E06-11D2-BF71-00A0C9DA4FA2")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComImport]
    public interface IEnumCRFields
    {
        /// <summary>
        /// rgptr is a single out CRField, so each call can return only one element: pass celt as 1
        /// and read pcFetched. The end of the list comes back with a success code, not an
        /// exception, so a loop must stop when pcFetched is 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Next([In] uint celt, [MarshalAs(UnmanagedType.Interface)] out CRField rgptr, out uint pcFetched);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Skip([In] uint celt);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Reset();
        /// <summary>
        /// The copy comes back through an out parameter here, while IEnumCrystalReportSource.Clone
        /// returns it. Both declarations map to the same native signature, because the runtime
        /// treats the last out parameter as the result either way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Clone([MarshalAs(UnmanagedType.Interface)] out IEnumCRFields ppEnum);
    }

    /// <summary>
    /// Hidden IUnknown enumerator that hands back report sources as plain objects, with the same
    /// slot-order rule as IEnumCRFields.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FHidden)]
    [Guid("3DCC8FB2-C434-11D1-A817-00A0C92784CD")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [ComImport]
    public interface IEnumCrystalReportSource
    {
        /// <summary>
        /// rgelt receives one IUnknown per call. Casting it to a specific interface makes the
        /// runtime issue a QueryInterface, which throws InvalidCastException if the object does not
        /// support that interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Next([In] uint celt, [MarshalAs(UnmanagedType.IUnknown)] out object rgelt, out uint pceltFetched);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Skip([In] uint celt);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Reset();
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        IEnumCrystalReportSource Clone();
    }

    /// <summary>
    /// Creatable coclass in which one native object answers AddReport as well as the count and
    /// enumerator methods. Casting between ICrystalReportSourceRouter and
    /// ICrystalReportSourcePackage queries that same object.
    /// </summary>
    [Guid("A0E5F37E-CA67-11D1-A817-00A0C92784CD")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class ReportSourceRouterClass : ICrystalReportSourceRouter, ReportSourceRouter, ICrystalReportSourcePackage
    {
        /// <summary>
        /// Dispatch id 1 matches ICrystalReportSourceRouter.AddReport, so late-bound and
        /// early-bound callers reach the same native method.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddReport([MarshalAs(UnmanagedType.IUnknown)] object pUnknown);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern IEnumCrystalReportSource EnumCrystalReportSource();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void GetCount(out int plCount);
    }
}
