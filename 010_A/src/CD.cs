/*
 * Declares the managed side of a broad set of native Windows calls, together with the structures
 * they read and write, the shapes of the callbacks they accept and a table of numeric constants,
 * all as static members of one internal class. Calls go from managed code into user32, gdi32,
 * kernel32, msimg32, comctl32, uxtheme and dwmapi through P/Invoke. A separate group binds
 * ssapihook.dll by ordinal. Many entry points appear under several overloads whose parameter types
 * differ, so a caller can choose the one that takes IntPtr.Zero, a string, a structure or a
 * delegate as needed. The class keeps no state; the ordering rules are the native ones, such as
 * pairing BeginPaint with EndPaint and GetDC with ReleaseDC. At the end, thin wrappers with
 * readable names forward to the short-named imports.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;
using System.Text;

namespace A
{
    /// <summary>
    /// Everything in the class is static: nested types, constants, extern imports and forwarding
    /// methods. Nothing here needs an instance, and the sealed, internal class keeps the surface
    /// inside this assembly.
    /// </summary>
    internal sealed class CD
    {
        /// <summary>
        /// Four-int value type passed by ref or out to GetWindowRect, GetClientRect, FillRect,
        /// InvalidateRect, GetRgnBox and similar calls. Its fields must therefore stay in this
        /// order and keep int width. By position, eq, er, es and et receive the rectangle's left,
        /// top, right and bottom edges.
        /// </summary>
        public struct WB
        {
            public int eq;

            public int er;

            public int es;

            public int et;

            public int A
            {
                get
                {
                    return this.eq;
                }
            }

            public int B
            {
                get
                {
                    return this.er;
                }
            }

            /// <summary>
            /// C is the horizontal extent es minus eq. For eq = 10 and es = 35 it returns 25. It
            /// goes negative when es lies to the left of eq, which an empty or inverted rectangle
            /// can produce.
            /// </summary>
            public int C
            {
                get
                {
                    return this.es - this.eq;
                }
            }

            /// <summary>
            /// D is the vertical extent et minus er, computed the same way. For er = 5 and et = 5
            /// it returns 0.
            /// </summary>
            public int D
            {
                get
                {
                    return this.et - this.er;
                }
            }

            /// <summary>
            /// HasArea needs both extents to be strictly positive. A rectangle with eq = 40 and es
            /// = 40 has C = 0, so it reports false even if its height is large.
            /// </summary>
            public bool HasArea
            {
                get
                {
                    return this.C > 0 && this.D > 0;
                }
            }

            /// <summary>
            /// The constructor's C and D parameters are stored as the far edges es and et, not as
            /// extents. So new WB(10, 20, 30, 50) gives a C property of 20 and a D property of 30.
            /// </summary>
            public WB(int A, int B, int C, int D)
            {
                this.eq = A;
                this.er = B;
                this.es = C;
                this.et = D;
            }
        }

        /// <summary>
        /// Two-int point passed to ScreenToClient, ClientToScreen, GetCursorPos, MapWindowPoints,
        /// MoveToEx and the viewport-origin calls. A fills the x slot and B the y slot by position.
        /// </summary>
        public struct XB
        {
            public int A;

            public int B;

            public XB(int A, int B)
            {
                this.A = A;
                this.B = B;
            }
        }

        /// <summary>
        /// Passed by ref as the size argument of UpdateLayeredWindow, which reads its two ints as
        /// width and then height.
        /// </summary>
        public struct YB
        {
            public int A;

            public int B;
        }

        /// <summary>
        /// Passed by ref to DwmExtendFrameIntoClientArea, which reads its four ints in declared
        /// order as the margins by which the frame extends into the client area.
        /// </summary>
        public struct ZB
        {
            public int A;

            public int B;

            public int C;

            public int D;
        }

        /// <summary>
        /// Filled by GetObjectW through the overload taking ref AC; the caller passes this type's
        /// marshaled size as the byte count. The two ushort fields keep the native 16-bit width, so
        /// the IntPtr after them lands at the offset native code writes.
        /// </summary>
        public struct AC
        {
            public int A;

            public int B;

            public int C;

            public int D;

            public ushort eu;

            public ushort ev;

            public IntPtr ew;
        }

        /// <summary>
        /// CharSet.Auto makes fb and fc marshal as UTF-16 strings on NT-based Windows. The four
        /// leading IntPtr fields make the first int start at offset 32 in a 64-bit process and at
        /// 16 in a 32-bit one.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        public struct BC
        {
            public IntPtr A;

            public IntPtr B;

            public IntPtr C;

            public IntPtr D;

            public int ex;

            public int ey;

            public int ez;

            public int fa;

            public int E;

            public string fb;

            public string fc;

            public int F;
        }

        /// <summary>
        /// Its two leading IntPtr fields change width with the process, so fd sits at offset 16 in
        /// a 64-bit process and at 8 in a 32-bit one.
        /// </summary>
        public struct CC
        {
            public IntPtr A;

            public IntPtr B;

            public int fd;

            public int fe;

            public int C;

            public int D;

            public uint ff;
        }

        /// <summary>
        /// Read and written through GetWindowPlacement and SetWindowPlacement. Native code expects
        /// A to hold the structure's byte size, so set it to Marshal.SizeOf(typeof(DC)) before
        /// either call. The XB and WB fields are stored inline, so the whole placement travels as
        /// one block.
        /// </summary>
        public struct DC
        {
            public int A;

            public uint fg;

            public uint B;

            public XB fh;

            public XB fi;

            public WB fj;
        }

        /// <summary>
        /// Three rectangles stored inline, 16 bytes each, followed by a pointer-sized field. The
        /// pointer sits at offset 48 and, in a 64-bit process, needs no padding before it.
        /// </summary>
        public struct EC
        {
            public WB A;

            public WB B;

            public WB C;

            public IntPtr fk;
        }

        /// <summary>
        /// Receives a queued message from PeekMessageW through its out overload. By position, A is
        /// the target window, fl the message number, B and C its two pointer-sized parameters, fm
        /// its time and fn the cursor point when it was posted.
        /// </summary>
        public struct FC
        {
            public IntPtr A;

            public uint fl;

            public IntPtr B;

            public IntPtr C;

            public uint fm;

            public XB fn;
        }

        public struct GC
        {
            public int A;

            public int B;
        }

        /// <summary>
        /// Passed by ref to GetVersionExW. A must hold Marshal.SizeOf(typeof(HC)) before the call,
        /// because the native side reads it to decide which layout it is filling.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct HC
        {
            public int A;

            public int B;

            public int C;

            public int D;

            public int E;

            /// <summary>
            /// ByValTStr with SizeConst 128 and CharSet.Unicode marshals fo as an inline
            /// 128-character UTF-16 buffer of 256 bytes. It is read back as a string ending at the
            /// first null character.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
            public string fo;
        }

        /// <summary>
        /// Passed by ref to TrackMouseEvent. A must be set to the structure size first. By
        /// position, B carries the request flags, fp the window to watch and C the hover time in
        /// milliseconds.
        /// </summary>
        public struct IC
        {
            public uint A;

            public uint B;

            public IntPtr fp;

            public uint C;
        }

        /// <summary>
        /// Five points stored inline, 8 bytes each, 40 bytes in all, with no pointer fields, so the
        /// size is the same in 32- and 64-bit processes.
        /// </summary>
        public struct JC
        {
            public XB A;

            public XB B;

            public XB C;

            public XB D;

            public XB E;
        }

        /// <summary>
        /// Filled by BeginPaint through its out overload and handed back unchanged to yq
        /// (EndPaint). By position, A is the paint DC, fq the erase flag and fr the area to
        /// repaint, which PAINTSTRUCT.rcPaint below exposes. Its bool fields marshal as 4-byte
        /// Win32 BOOL values by default, which keeps every later field at the offset native code
        /// uses.
        /// </summary>
        public struct KC
        {
            public IntPtr A;

            public bool fq;

            public WB fr;

            public bool B;

            public bool C;

            public int fs;

            public int ft;

            public int fu;

            public int D;

            public int E;

            public int F;

            public int G;

            public int H;
        }

        public struct LC
        {
            public int A;

            public int B;

            public int C;

            public int D;

            public int E;

            public IntPtr fv;
        }

        /// <summary>
        /// A class rather than a struct, so GetMenuItemInfoW and SetMenuItemInfoW receive it by
        /// reference without ref, and it can be reused between calls. By position, A carries the
        /// structure size and B the mask that says which members native code reads or writes.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public class QC
        {
            public int A;

            public int B;

            public int C;

            public int D;

            public int E;

            public IntPtr gq;

            public IntPtr gr;

            public IntPtr gs;

            public IntPtr gt;

            public IntPtr gu;

            public int F;
        }

        /// <summary>
        /// Passed by ref through one SendMessageW overload. The marshaler allocates a temporary
        /// null-terminated UTF-16 copy for gb and frees it after the call, so the receiving window
        /// must not keep that pointer past the synchronous send.
        /// </summary>
        public struct MC
        {
            public int A;

            public uint fw;

            public int B;

            public int C;

            public byte fx;

            public byte fy;

            public short fz;

            public IntPtr ga;

            [MarshalAs(UnmanagedType.LPWStr)]
            public string gb;

            public int D;
        }

        /// <summary>
        /// Sent by ref through SendMessageW like MC. The LPWStr field gc is marshaled as a
        /// temporary UTF-16 copy that lives only for the duration of the call.
        /// </summary>
        public struct NC
        {
            public uint A;

            public uint B;

            public uint C;

            [MarshalAs(UnmanagedType.LPWStr)]
            public string gc;

            public int gd;

            public int ge;

            public IntPtr gf;
        }

        /// <summary>
        /// Also sent by ref through SendMessageW. Its LPWStr field gh follows the same
        /// temporary-copy rule, while the IntPtr fields pass raw pointers untouched.
        /// </summary>
        public struct OC
        {
            public uint A;

            public int gg;

            [MarshalAs(UnmanagedType.LPWStr)]
            public string gh;

            public IntPtr gi;

            public int B;

            public int C;

            public IntPtr gj;

            public int D;

            public int E;

            public uint gk;

            public IntPtr gl;
        }

        public struct PC
        {
            public int A;

            public int B;

            public int C;

            public int D;

            public int E;

            public IntPtr gm;

            public IntPtr gn;

            public WB go;

            public IntPtr gp;
        }

        /// <summary>
        /// Filled by GetComboBoxInfo, and A must be set to the structure size before the call. By
        /// position, gv and B receive two rectangles, gw a state word, and gx, gy and C three
        /// window handles.
        /// </summary>
        public struct RC
        {
            public int A;

            public WB gv;

            public WB B;

            public int gw;

            public IntPtr gx;

            public IntPtr gy;

            public IntPtr C;
        }

        /// <summary>
        /// Filled by GetMenuBarInfo, and A must hold the structure size first. gz receives the
        /// bar's screen rectangle, and ha and B receive two handles.
        /// </summary>
        public struct SC
        {
            public int A;

            public WB gz;

            public IntPtr ha;

            public IntPtr B;

            /// <summary>
            /// Native code packs two one-bit flags into this int, so test individual bits rather
            /// than comparing the whole value with 1.
            /// </summary>
            public int hb;
        }

        public struct TC
        {
            public IntPtr A;

            public IntPtr B;

            public int hc;
        }

        /// <summary>
        /// UC and VC both begin with a TC stored inline, so a pointer to either can first be read
        /// as a TC to inspect the shared leading fields before the rest is read.
        /// </summary>
        public struct UC
        {
            public TC A;

            public int hd;

            public IntPtr he;

            public WB hf;

            public IntPtr B;

            public int hg;

            public IntPtr C;
        }

        public struct VC
        {
            public TC A;

            public int hh;

            public IntPtr hi;

            public WB hj;

            public IntPtr B;

            public int hk;

            public IntPtr C;

            public IntPtr D;

            public IntPtr E;

            public IntPtr F;

            public int hl;

            public int hm;

            public int hn;

            public int ho;

            public int G;

            public int H;

            public WB hp;

            public int I;

            public int J;

            public int K;
        }

        /// <summary>
        /// Four bytes passed by value to AlphaBlend and by ref to UpdateLayeredWindow. The field
        /// order is the byte order native code reads, and at 4 bytes the whole struct travels by
        /// value like a single 32-bit argument.
        /// </summary>
        public struct WC
        {
            public byte A;

            public byte B;

            public byte C;

            public byte D;
        }

        /// <summary>
        /// Three ints sent by ref through SendMessageW. Because that send is synchronous, the
        /// receiver can read and overwrite them and the caller sees the result when the call
        /// returns.
        /// </summary>
        public struct XC
        {
            public int A;

            public int B;

            public int C;
        }

        /// <summary>
        /// Filled by GetTextMetricsW. CharSet.Unicode makes the four char fields 2 bytes each, to
        /// match the wide variant, after the eleven leading ints; the five trailing bytes are
        /// packed without padding between them.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct YC
        {
            public int A;

            public int B;

            public int C;

            public int D;

            public int E;

            public int F;

            public int G;

            public int H;

            public int I;

            public int J;

            public int K;

            public char hq;

            public char hr;

            public char hs;

            public char ht;

            public byte hu;

            public byte hv;

            public byte hw;

            public byte hx;

            public byte hy;
        }

        /// <summary>
        /// Passed by ref as the pointer argument of SystemParametersInfoW, which reads or writes
        /// its two ints depending on the action code given in the first argument.
        /// </summary>
        public struct ZC
        {
            public int A;

            public int B;
        }

        /// <summary>
        /// Managed shape of a window procedure. An instance handed to the SetWindowLongPtrW or
        /// SetWindowLongW overloads becomes a native function pointer. The caller must keep the
        /// delegate referenced for as long as the window may call it, because after garbage
        /// collection that pointer no longer leads to valid code.
        /// </summary>
        [System.Security.SuppressUnmanagedCodeSecurity]
        public delegate IntPtr RB(IntPtr hwnd, int nMsg, IntPtr wParam, IntPtr lParam);

        public delegate IntPtr SB(int nCode, IntPtr wParam, IntPtr lParam);

        public delegate bool TB(IntPtr hModule, IntPtr lpszType, IntPtr lpszName, IntPtr lParam);

        /// <summary>
        /// Callback for EnumThreadWindows. Returning false stops the enumeration early, and lParam
        /// is the value passed as that call's third argument.
        /// </summary>
        public delegate bool UB(IntPtr hwnd, IntPtr lParam);

        /// <summary>
        /// Callback for EnumChildWindows, with the same contract: true continues, false stops, and
        /// lParam carries the caller's value through unchanged.
        /// </summary>
        public delegate bool VB(IntPtr hwnd, IntPtr lParam);

        /// <summary>
        /// Passed by ref to DwmEnableBlurBehindWindow. A is a bit mask naming which of the other
        /// members native code should read. The bool fields marshal as 4-byte BOOL, which keeps ia
        /// at its native offset.
        /// </summary>
        public struct AD
        {
            public uint A;

            public bool hz;

            public IntPtr ia;

            public bool B;
        }

        /// <summary>
        /// Passed by ref to SetWindowThemeAttribute, together with its byte size of 8. By position,
        /// A holds the flag values and B the mask of which flags to apply.
        /// </summary>
        public struct BD
        {
            public uint A;

            public uint B;
        }

        /// <summary>
        /// Numeric arguments for the native calls below. As const fields they are copied into each
        /// use at compile time, so no lookup happens at run time. A changed value reaches only code
        /// that is recompiled.
        /// </summary>
        public const int al = 0;

        public const int am = 1;

        public const int an = 2;

        public const int ao = 10;

        public const int ap = 11;

        public const int aq = 7;

        public const int ar = 8;

        public const int at = 16;

        public const int au = 21;

        public const int av = 49;

        public const int aw = 48;

        public const int ax = 33;

        public const int ay = 26;

        public const int az = 512;

        public const int ba = 522;

        /// <summary>
        /// bb repeats az's value of 512. These are two separate names for one number, so editing
        /// one does not change the other.
        /// </summary>
        public const int bb = 512;

        public const int bc = 49493;

        public const int bd = 675;

        public const int be = 672;

        public const int bf = 674;

        public const int bg = 513;

        public const int bh = 514;

        public const int bi = 515;

        public const int bj = 516;

        public const int bk = 517;

        public const int bl = 164;

        public const int bm = 165;

        public const int bn = 166;

        public const int bo = 167;

        public const int bp = 168;

        public const int bq = 169;

        public const int br = 6;

        public const int bs = 28;

        public const int bt = 124;

        public const int bu = 125;

        public const int bv = 127;

        public const int bw = 128;

        public const int bx = 13;

        public const int Z = 518;

        public const int AB = 519;

        public const int BB = 520;

        public const int bz = 70;

        public const int ca = 71;

        public const int cb = 5;

        public const int cc = 3;

        public const int cd = 32;

        public const int ce = 273;

        public const int cf = 274;

        public const int cg = 12;

        public const int ch = 123;

        public const int ci = 276;

        public const int cj = 277;

        public const int ck = 485;

        public const int cl = 36;

        public const int cm = 544;

        public const int cn = 545;

        public const int co = 546;

        public const int cp = 547;

        public const int cq = 548;

        public const int cr = 549;

        public const int cs = 550;

        public const int ct = 551;

        public const int cu = 552;

        public const int cv = 553;

        public const int cw = 560;

        public const int cx = 561;

        /// <summary>
        /// 2147483648u is one past int.MaxValue, so it needs uint. An unchecked cast to int turns
        /// it into int.MinValue.
        /// </summary>
        public const uint cy = 2147483648u;

        public const int CB = 129;

        public const int DB = 130;

        public const int EB = 131;

        public const int FB = 132;

        public const int GB = 133;

        public const int HB = 135;

        public const int IB = 136;

        public const int JB = 15;

        public const int KB = 275;

        public const int LB = 20;

        public const int MB = 134;

        public const int NB = 160;

        public const int OB = 161;

        public const int PB = 162;

        public const int QB = 163;

        /// <summary>
        /// 2156396544u also exceeds int.MaxValue; it equals cy plus 8912896.
        /// </summary>
        public const uint cz = 2156396544u;

        public const int DD = 562;

        public const int ED = 563;

        public const int FD = 564;

        public const int GD = 31;

        public const int HD = 289;

        public const int ID = 256;

        public const int JD = 257;

        public const int KD = 24;

        public const int LD = 794;

        public const int MD = 532;

        public const int ND = 533;

        public const int OD = 534;

        public const int PD = 43;

        public const int QD = 44;

        public const int RD = 295;

        public const int SD = 296;

        public const int TD = 297;

        public const int UD = 306;

        public const int VD = 307;

        public const int WD = 308;

        public const int XD = 309;

        public const int YD = 310;

        public const int ZD = 311;

        public const int AE = 312;

        public const int BE = 78;

        public const int CE = 272;

        public const int DE = 792;

        public const int EE = 791;

        public const int FE = 529;

        public const int GE = 530;

        public const int HE = 278;

        public const int IE = 279;

        public const int JE = 287;

        public const int KE = 288;

        public const int LE = 260;

        public const int ME = 261;

        public const int NE = 262;

        public const int OE = 528;

        /// <summary>
        /// PE repeats ck's value of 485.
        /// </summary>
        public const int PE = 485;

        public const int QE = 1024;

        public const int RE = 798;

        public const int SE = 174;

        public const int TE = 175;

        /// <summary>
        /// UE and VE are negative. Passed as int they stay negative, while an unchecked cast to
        /// uint gives 4294967284 and 4294967280.
        /// </summary>
        public const int UE = -12;

        public const int VE = -16;

        /// <summary>
        /// WE through WF form a gapless run from 14592 to 14616, with YE repeating WE's value. XE
        /// is WE plus 256.
        /// </summary>
        public const int WE = 14592;

        public const int XE = 14848;

        public const int YE = 14592;

        public const int ZE = 14593;

        public const int AF = 14594;

        public const int BF = 14595;

        public const int CF = 14596;

        public const int DF = 14597;

        public const int EF = 14598;

        public const int FF = 14599;

        public const int GF = 14600;

        public const int HF = 14601;

        public const int IF = 14602;

        public const int JF = 14603;

        public const int KF = 14604;

        public const int LF = 14605;

        public const int MF = 14606;

        public const int NF = 14607;

        public const int OF = 14608;

        public const int PF = 14609;

        public const int QF = 14610;

        public const int RF = 14611;

        public const int SF = 14612;

        public const int TF = 14613;

        public const int UF = 14614;

        public const int VF = 14615;

        public const int WF = 14616;

        /// <summary>
        /// YF is XF plus 1024, and ZF through HG all fall between those two values.
        /// </summary>
        public const int XF = 36864;

        public const int YF = 37888;

        public const int ZF = 36942;

        public const int AG = 37173;

        public const int BG = 37171;

        public const int CG = 37176;

        public const int DG = 37172;

        public const int EG = 37174;

        public const int FG = 37175;

        public const int GG = 37170;

        public const int HG = 37137;

        public const int IG = 848007449;

        public const int JG = 8192;

        public const int KG = 8193;

        public const int LG = 8194;

        public const int MG = 233;

        public const int NG = 234;

        public const int OG = 245;

        public const int PG = 243;

        public const int QG = 240;

        public const int RG = 241;

        public const int SG = 1035;

        public const int TG = 4864;

        public const int UG = 4868;

        public const int VG = 4874;

        public const int WG = 4875;

        public const int XG = 4904;

        public const int YG = 4911;

        public const int ZG = 4917;

        public const int AH = 4924;

        public const int BH = 1048;

        public const int CH = 1049;

        public const int DH = 1053;

        public const int EH = 1068;

        public const int FH = 1073;

        public const int GH = 1082;

        public const int HH = 1080;

        public const int IH = 1081;

        public const int JH = 1087;

        public const int KH = 1108;

        public const int LH = 1109;

        public const int MH = 1026;

        public const int NH = 1034;

        public const int OH = 4608;

        public const int PH = 4608;

        public const int QH = 4615;

        public const int RH = 4617;

        public const int SH = 4619;

        public const int TH = 4629;

        public const int UH = 4352;

        public const int VH = 4381;

        public const int WH = 4382;

        public const int XH = 4392;

        public const int YH = 4096;

        public const int ZH = 4097;

        public const int AI = 4132;

        public const int BI = 4134;

        public const int CI = 4117;

        public const int DI = 4150;

        public const int EI = 4151;

        public const int FI = 8194;

        public const int GI = 1043;

        public const int HI = 1091;

        /// <summary>
        /// II through UI run without gaps from 1024 to 1036, and VI through GJ from 1041 to 1052.
        /// Several of these numbers also appear under other names in this class: KI and MH are both
        /// 1026, and SI and NH are both 1034.
        /// </summary>
        public const int II = 1024;

        public const int JI = 1025;

        public const int KI = 1026;

        public const int LI = 1027;

        public const int MI = 1028;

        public const int NI = 1029;

        public const int OI = 1030;

        public const int PI = 1031;

        public const int QI = 1032;

        public const int RI = 1033;

        public const int SI = 1034;

        public const int TI = 1035;

        public const int UI = 1036;

        public const int VI = 1041;

        public const int WI = 1042;

        public const int XI = 1043;

        public const int YI = 1044;

        public const int ZI = 1045;

        public const int AJ = 1046;

        public const int BJ = 1047;

        public const int CJ = 1048;

        public const int DJ = 1049;

        public const int EJ = 1050;

        public const int FJ = 1051;

        public const int GJ = 1052;

        /// <summary>
        /// HJ to LJ step by 256, from 256 to 1280. MJ, NJ and OJ sit 1, 257 and 258 above LJ.
        /// </summary>
        public const int HJ = 256;

        public const int IJ = 512;

        public const int JJ = 768;

        public const int KJ = 1024;

        public const int LJ = 1280;

        public const int MJ = 1281;

        public const int NJ = 1537;

        public const int OJ = 1538;

        public const int PJ = -1;

        public const int QJ = 1;

        public const int RJ = 2;

        public const int SJ = 3;

        public const int TJ = 4;

        public const int UJ = 5;

        public const int VJ = 6;

        public const int WJ = 7;

        public const int XJ = 8;

        public const int YJ = 9;

        public const int ZJ = 10;

        public const int AK = 0;

        public const int BK = 1;

        public const int CK = 1;

        public const int DK = -1;

        /// <summary>
        /// -16777216 is the int whose top eight bits are all set and whose lower 24 bits are clear;
        /// as a uint it reads 4278190080.
        /// </summary>
        public const int EK = -16777216;

        public const int FK = 12;

        public const int GK = 0;

        public const int HK = 1;

        public const int IK = 2;

        public const int JK = 3;

        public const int KK = 7;

        public const int LK = 8;

        public const int MK = 15;

        public const int NK = 32;

        public const int OK = 33;

        public const int PK = 45;

        public const int QK = 46;

        public const int RK = 7;

        public const int SK = 8;

        public const int TK = 32;

        public const int UK = 33;

        public const int VK = 92;

        public const int WK = 30;

        public const int XK = 31;

        public const int YK = 52;

        public const int ZK = 53;

        public const int AL = 4;

        public const int BL = 51;

        public const int CL = 1;

        public const int DL = 2;

        public const int EL = 3;

        public const int FL = 4;

        public const int GL = 0;

        public const int HL = 1;

        public const int IL = 1;

        public const int JL = 2;

        public const int KL = 32;

        public const int LL = 512;

        public const int ML = 131072;

        public const int NL = -3;

        public const int OL = -2;

        public const int PL = -1;

        public const int QL = 0;

        public const int RL = 1;

        public const int SL = 2;

        public const int TL = 3;

        public const int UL = 4;

        public const int VL = 5;

        public const int WL = 6;

        public const int XL = 7;

        public const int YL = 8;

        public const int ZL = 9;

        public const int AM = 10;

        public const int BM = 11;

        public const int CM = 12;

        public const int DM = 13;

        public const int EM = 14;

        public const int FM = 15;

        public const int GM = 16;

        public const int HM = 17;

        public const int IM = 18;

        public const int JM = 19;

        public const int KM = 20;

        public const int LM = 21;

        /// <summary>
        /// DMB to HNB are private, so only code inside CD can use them. They number 0 to 30 in
        /// order.
        /// </summary>
        private const int DMB = 0;

        private const int EMB = 1;

        private const int FMB = 2;

        private const int GMB = 3;

        private const int HMB = 4;

        private const int IMB = 5;

        private const int JMB = 6;

        private const int KMB = 7;

        private const int LMB = 8;

        private const int MMB = 9;

        private const int NMB = 10;

        private const int OMB = 11;

        private const int PMB = 12;

        private const int QMB = 13;

        private const int RMB = 14;

        private const int SMB = 15;

        private const int TMB = 16;

        private const int UMB = 17;

        private const int VMB = 18;

        private const int WMB = 19;

        private const int XMB = 20;

        private const int YMB = 21;

        private const int ZMB = 22;

        private const int ANB = 23;

        private const int BNB = 24;

        private const int CNB = 25;

        private const int DNB = 26;

        private const int ENB = 27;

        private const int FNB = 28;

        private const int GNB = 29;

        private const int HNB = 30;

        /// <summary>
        /// MM repeats HNB's value of 30, and NM and OM continue with 31 and 32, but these three are
        /// public.
        /// </summary>
        public const int MM = 30;

        public const int NM = 31;

        public const int OM = 32;

        public const int PM = 1;

        public const int QM = 2;

        public const int RM = 3;

        public const int SM = 1;

        public const int TM = 2;

        public const int UM = 4;

        public const int VM = 0;

        public const int WM = 1;

        public const int XM = 2;

        /// <summary>
        /// YM through IN are successive powers of two from 1 to 1024, and JN is 32768. Any
        /// combination made with bitwise OR can therefore be taken apart again bit by bit.
        /// </summary>
        public const int YM = 1;

        public const int ZM = 2;

        public const int AN = 4;

        public const int BN = 8;

        public const int CN = 16;

        public const int DN = 32;

        public const int EN = 64;

        public const int FN = 128;

        public const int GN = 256;

        public const int HN = 512;

        public const int IN = 1024;

        public const int JN = 32768;

        /// <summary>
        /// KN equals LN plus 2048, and PN is KN plus 3.
        /// </summary>
        public const int KN = 6144;

        public const int LN = 4096;

        public const int MN = 32;

        public const int NN = 512;

        public const int ON = 6199;

        public const int PN = 6147;

        public const int QN = 3;

        public const int RN = 0;

        public const int SN = 1;

        public const int TN = -1;

        public const int UN = -2;

        public const int VN = -3;

        /// <summary>
        /// WN is 65535, the largest value a 16-bit unsigned field can hold.
        /// </summary>
        public const int WN = 65535;

        public const int XN = 2048;

        public const int YN = 0;

        public const int ZN = 1;

        public const int AO = 2;

        public const int BO = 0;

        public const int CO = 8;

        public const int DO = 0;

        public const int EO = 4;

        public const int FO = 256;

        public const int GO = 16;

        public const int HO = 32;

        public const int IO = 64;

        public const int JO = 0;

        public const int KO = 128;

        public const int LO = 4096;

        public const int MO = 8192;

        public const int NO = 16384;

        public const int OO = 16;

        public const int PO = 256;

        public const int QO = 16;

        public const int RO = 32;

        public const int SO = 64;

        public const int TO = 128;

        public const int UO = 256;

        public const int VO = 512;

        /// <summary>
        /// WO is UO and VO combined: 256 | 512 = 768.
        /// </summary>
        public const int WO = 768;

        public const int XO = 1024;

        public const int YO = 0;

        public const int ZO = 1;

        public const int AP = 2;

        public const int BP = 1;

        public const int CP = 2;

        public const int DP = 4;

        public const int EP = 8;

        public const int FP = 16;

        public const int GP = 32;

        /// <summary>
        /// HP through RP are the powers of two from 1 to 1024, one bit each, and SP and TP continue
        /// with higher single bits.
        /// </summary>
        public const int HP = 1;

        public const int IP = 2;

        public const int JP = 4;

        public const int KP = 8;

        public const int LP = 16;

        public const int MP = 32;

        public const int NP = 64;

        public const int OP = 128;

        public const int PP = 256;

        public const int QP = 512;

        public const int RP = 1024;

        public const int SP = 65536;

        public const int TP = 2097152;

        public const int UP = 0;

        public const int VP = 1024;

        public const int WP = 0;

        /// <summary>
        /// XP through LQ descend one bit at a time from 1073741824 down to 65536. The composite
        /// values that follow are built from them.
        /// </summary>
        public const int XP = 1073741824;

        public const int YP = 536870912;

        public const int ZP = 268435456;

        public const int AQ = 134217728;

        public const int BQ = 67108864;

        public const int CQ = 33554432;

        public const int DQ = 16777216;

        public const int EQ = 8388608;

        public const int FQ = 4194304;

        public const int GQ = 2097152;

        public const int HQ = 1048576;

        public const int IQ = 524288;

        public const int JQ = 262144;

        public const int KQ = 131072;

        public const int LQ = 65536;

        public const int MQ = 131072;

        public const int NQ = 65536;

        public const int OQ = 0;

        public const int PQ = 536870912;

        public const int QQ = 262144;

        /// <summary>
        /// RQ is GQ | HQ, 2097152 + 1048576 = 3145728.
        /// </summary>
        public const int RQ = 3145728;

        /// <summary>
        /// SQ is EQ | FQ: 8388608 + 4194304 = 12582912.
        /// </summary>
        public const int SQ = 12582912;

        /// <summary>
        /// TQ is YP | DQ: 536870912 + 16777216 = 553648128.
        /// </summary>
        public const int TQ = 553648128;

        /// <summary>
        /// UQ is KQ | LQ: 131072 + 65536 = 196608.
        /// </summary>
        public const int UQ = 196608;

        /// <summary>
        /// VQ is SQ plus 128: 12582912 + 128 = 12583040.
        /// </summary>
        public const int VQ = 12583040;

        public const int WQ = 1073741824;

        /// <summary>
        /// XQ is SQ | IQ | JQ | KQ | LQ: 12582912 + 524288 + 262144 + 131072 + 65536 = 13565952.
        /// </summary>
        public const int XQ = 13565952;

        public const int YQ = 1;

        public const int ZQ = 4;

        public const int AR = 8;

        public const int BR = 16;

        public const int CR = 32;

        public const int DR = 64;

        public const int ER = 128;

        public const int FR = 256;

        public const int GR = 512;

        public const int HR = 1024;

        public const int IR = 4096;

        public const int JR = 0;

        public const int KR = 8192;

        public const int LR = 0;

        public const int MR = 16384;

        public const int NR = 0;

        public const int OR = 65536;

        public const int PR = 131072;

        public const int QR = 262144;

        public const int RR = 524288;

        public const int SR = 1048576;

        public const int TR = 4194304;

        public const int UR = 33554432;

        /// <summary>
        /// da has the same value as AQ, 134217728, typed as uint for parameters declared uint.
        /// </summary>
        public const uint da = 134217728u;

        public const int VR = 768;

        public const int WR = 392;

        public const int XR = 1;

        public const int YR = 2;

        public const int ZR = 3;

        public const int AS = 4;

        public const int BS = 65536;

        public const int CS = 65537;

        public const int DS = 65538;

        public const int ES = 65539;

        public const int FS = 65540;

        public const int GS = 131072;

        public const int HS = 0;

        public const int IS = 2;

        public const int JS = 4;

        public const int KS = 16;

        public const int LS = 32;

        public const int MS = 32;

        public const int NS = 64;

        public const int OS = 16777216;

        public const int PS = 1;

        public const int QS = 2;

        public const int RS = 4;

        public const int SS = 8;

        public const int TS = 16;

        public const int US = 32;

        public const int VS = 64;

        public const int WS = 128;

        public const int XS = 256;

        public const int YS = 512;

        /// <summary>
        /// db through de are consecutive uint values from 368 to 371.
        /// </summary>
        public const uint db = 368u;

        public const uint dc = 369u;

        public const uint dd = 370u;

        public const uint de = 371u;

        public const int ZS = 0;

        public const int AT = 1;

        public const int BT = 2;

        public const int CT = 3;

        public const int DT = 4;

        public const int ET = 5;

        public const int FT = 6;

        public const int GT = 7;

        public const int HT = 8;

        public const int IT = 9;

        public const int JT = 10;

        public const int KT = 11;

        public const int LT = 15;

        public const int MT = 32;

        public const int NT = 0;

        public const int OT = 64;

        public const int PT = 128;

        public const int QT = 256;

        public const int RT = 512;

        /// <summary>
        /// ST is QT | RT, 256 + 512 = 768. VT below is TT | UT, 1024 + 2048 = 3072.
        /// </summary>
        public const int ST = 768;

        public const int TT = 1024;

        public const int UT = 2048;

        public const int VT = 3072;

        public const int WT = 4096;

        public const int XT = 8192;

        public const int YT = 16384;

        public const int ZT = 32768;

        public const int AU = 32;

        public const int BU = 0;

        public const int CU = 1;

        public const int DU = 2;

        public const int EU = 4;

        public const int FU = 8;

        public const int GU = 0;

        public const int HU = 1;

        public const int IU = 2;

        public const int JU = 3;

        public const int KU = 4;

        public const int LU = 5;

        public const int MU = 6;

        public const int NU = 7;

        public const int OU = 8;

        public const int PU = 9;

        public const int QU = 10;

        public const int RU = 11;

        public const int SU = 12;

        public const int TU = 13;

        public const int UU = 14;

        public const int VU = 15;

        public const int WU = 16;

        public const int XU = 17;

        public const int YU = 18;

        public const int ZU = 31;

        public const int AV = 64;

        public const int BV = 128;

        public const int CV = 256;

        public const int DV = 512;

        public const int EV = 1024;

        public const int FV = 2048;

        public const int GV = 4096;

        public const int HV = 8192;

        public const int IV = 16384;

        public const int JV = 32768;

        /// <summary>
        /// KV and LV both equal JV | IV: 32768 + 16384 = 49152.
        /// </summary>
        public const int KV = 49152;

        public const int LV = 49152;

        public const int MV = 2048;

        public const int NV = 64;

        public const int OV = 256;

        public const int PV = 64;

        public const int QV = 128;

        public const int RV = 4;

        public const int SV = 8;

        public const int TV = 1024;

        public const int UV = 8192;

        public const int VV = 72;

        public const int WV = 1;

        public const int XV = 2;

        public const int YV = 4;

        public const int ZV = 8;

        public const int AW = 16;

        public const int BW = 1;

        public const int CW = 2;

        public const int DW = 255;

        public const int EW = 1;

        public const int FW = 2;

        public const int GW = 3;

        public const int HW = 65536;

        public const int IW = 131072;

        public const int JW = 262144;

        public const int KW = 524288;

        public const int LW = 1048576;

        public const int MW = 2097152;

        public const int NW = 4194304;

        public const int OW = 0;

        public const int PW = 1;

        public const int QW = 2;

        public const int RW = 4;

        public const int SW = 8;

        public const int TW = 128;

        public const int UW = 16;

        public const int VW = 32;

        public const int WW = 256;

        public const int XW = 512;

        public const int YW = 1024;

        public const int ZW = 2048;

        public const int AX = 4096;

        public const int BX = 8192;

        public const int CX = 16384;

        public const int DX = 32768;

        public const int EX = 6;

        public const int FX = 1;

        public const int GX = 8;

        public const int HX = 16;

        public const int IX = 128;

        public const int JX = 1;

        public const int KX = 2;

        public const int LX = 4;

        public const int MX = 8;

        public const int NX = 16;

        public const int OX = 32;

        public const int PX = 64;

        public const int QX = 128;

        public const int RX = 1;

        public const int SX = 2;

        public const int TX = 4;

        public const int UX = 8;

        public const int VX = 16;

        public const int WX = 32;

        public const int XX = 64;

        public const uint df = 2147483648u;

        public const int YX = 2;

        public const int ZX = 2;

        public const int AY = 8;

        public const int BY = 16;

        public const int CY = 32;

        public const int DY = 64;

        public const int EY = 128;

        public const int FY = 0;

        public const int GY = 256;

        public const int HY = 0;

        public const int IY = 512;

        public const int JY = 0;

        public const int KY = 8192;

        public const int LY = 1;

        public const int MY = 2;

        public const int NY = 1;

        public const int OY = 2;

        public const int PY = 0;

        public const int QY = 4;

        public const int RY = 0;

        public const int SY = 4;

        public const int TY = 0;

        public const int UY = 8;

        public const int VY = 16;

        public const int WY = 32;

        public const int XY = 64;

        public const int YY = 128;

        public const int ZY = 256;

        public const int AZ = 512;

        public const int BZ = 1024;

        public const int CZ = 4096;

        public const int DZ = 0;

        public const int EZ = 2;

        public const int FZ = 4;

        public const int GZ = 8;

        public const int HZ = 64;

        public const int IZ = 128;

        public const int JZ = 256;

        public const int KZ = 512;

        public const int LZ = 65536;

        public const int MZ = 1;

        public const int NZ = 1;

        public const int OZ = 2;

        public const int PZ = 4;

        public const int QZ = 8;

        public const int RZ = 16;

        public const int SZ = 32;

        public const int TZ = 64;

        public const int UZ = 128;

        public const int VZ = 256;

        public const int WZ = 0;

        public const int XZ = 1;

        public const int YZ = 2;

        public const int ZZ = 3;

        public const int AAB = 4;

        public const int BAB = 512;

        public const int CAB = 1024;

        public const int DAB = 2048;

        public const int EAB = 4096;

        public const int FAB = 8192;

        public const int GAB = 16384;

        public const int HAB = 32768;

        public const int IAB = 0;

        public const int JAB = 1;

        public const int KAB = 2;

        public const int LAB = 1;

        public const int MAB = 2;

        public const int NAB = 3;

        public const int OAB = 15;

        public const int PAB = 16;

        public const int QAB = 32;

        public const int RAB = 1024;

        public const int SAB = 2048;

        public const int TAB = 0;

        public const int UAB = 1;

        public const int VAB = 2;

        public const int WAB = 3;

        public const int XAB = 4;

        public const int YAB = 5;

        public const int ZAB = 0;

        public const int ABB = 1;

        public const int BBB = 2;

        public const int CBB = 2;

        public const int DBB = 4;

        public const int EBB = 4;

        public const int FBB = 2;

        public const int GBB = 4;

        public const int HBB = 8;

        public const int IBB = 16;

        public const int JBB = -16;

        public const int KBB = -20;

        public const int LBB = -4;

        public const int MBB = -4;

        public const int NBB = -6;

        public const int OBB = -8;

        public const int PBB = -10;

        public const int QBB = -26;

        /// <summary>
        /// RBB through ACB step by 16 from 61440 to 61584, and BCB through JCB step by 16 from
        /// 61696 to 61824. Each has its low four bits clear, so masking with LCB (65520) returns
        /// the same value. For example, 61459 &amp; 65520 gives 61456, which is SBB.
        /// </summary>
        public const int RBB = 61440;

        public const int SBB = 61456;

        public const int TBB = 61472;

        public const int UBB = 61488;

        public const int VBB = 61504;

        public const int WBB = 61520;

        public const int XBB = 61536;

        public const int YBB = 61552;

        public const int ZBB = 61568;

        public const int ACB = 61584;

        public const int BCB = 61696;

        public const int CCB = 61712;

        public const int DCB = 61728;

        public const int ECB = 61744;

        public const int FCB = 61760;

        public const int GCB = 61776;

        public const int HCB = 61792;

        public const int ICB = 61808;

        public const int JCB = 61824;

        /// <summary>
        /// KCB is RBB with its low four bits set: 61440 + 15.
        /// </summary>
        public const int KCB = 61455;

        public const int LCB = 65520;

        public const int MCB = 0;

        public const int NCB = 1;

        public const int OCB = 1;

        public const int PCB = 2;

        public const int QCB = 3;

        public const int RCB = 3;

        public const int SCB = 4;

        public const int TCB = 5;

        public const int UCB = 6;

        public const int VCB = 7;

        public const int WCB = 8;

        public const int XCB = 9;

        public const int YCB = 10;

        public const int ZCB = 11;

        public const int ADB = 27;

        public const int BDB = 37;

        public const int CDB = 39;

        public const int DDB = 13;

        public const int EDB = 16;

        public const int FDB = 17;

        public const int GDB = 18;

        public const int HDB = 34;

        public const int IDB = 38;

        public const int JDB = 40;

        public const int KDB = 41;

        public const int LDB = 121;

        /// <summary>
        /// dg is the low 16 bits all set, and dh and di are the single bits 536870912 and
        /// 1073741824, all typed uint.
        /// </summary>
        public const uint dg = 65535u;

        public const uint dh = 536870912u;

        public const uint di = 1073741824u;

        public const int MDB = 0;

        public const int NDB = 1;

        public const int ODB = 2;

        public const int PDB = 3;

        public const int QDB = 4;

        public const int RDB = 1;

        public const int SDB = 2;

        public const int TDB = 4;

        public const int UDB = 8;

        public const int VDB = 16;

        public const int WDB = 23;

        public const int XDB = 0;

        public const int YDB = 1;

        public const int ZDB = 2;

        public const int AEB = 3;

        public const int BEB = 0;

        public const int CEB = 0;

        public const int DEB = 1;

        public const int EEB = 1;

        public const int FEB = 2;

        public const int GEB = 2;

        public const int HEB = 3;

        public const int IEB = 3;

        public const int JEB = 4;

        public const int KEB = 5;

        public const int LEB = 6;

        public const int MEB = 6;

        public const int NEB = 7;

        public const int OEB = 7;

        public const int PEB = 8;

        public const int QEB = 0;

        public const int REB = 3;

        public const int SEB = 1;

        public const int TEB = 2;

        public const int UEB = 1;

        public const int VEB = 2;

        public const int WEB = 1;

        public const int XEB = 2;

        public const int YEB = 1;

        public const int ZEB = 2;

        public const int AFB = 16;

        public const int BFB = 1073741824;

        public const uint dj = 2147483648u;

        public const int CFB = 1;

        public const int DFB = 2;

        public const int EFB = 4;

        public const int FFB = 8;

        public const int GFB = 16;

        public const int HFB = 32;

        public const int IFB = 64;

        public const int JFB = 2048;

        public const int KFB = 0;

        public const int LFB = 2;

        public const int MFB = 0;

        public const int NFB = 4;

        public const int OFB = 8;

        public const int PFB = 0;

        public const int QFB = 16;

        public const int RFB = 32;

        public const int SFB = 0;

        public const int TFB = 64;

        public const int UFB = 128;

        public const int VFB = 256;

        public const int WFB = 16384;

        public const int XFB = 1;

        public const int YFB = 2;

        public const int ZFB = 4;

        public const int AGB = 8;

        public const int BGB = 16;

        public const int CGB = 32;

        public const int DGB = 64;

        public const int EGB = 128;

        public const int FGB = 256;

        public const int GGB = 512;

        public const int HGB = 1024;

        public const int IGB = 2048;

        public const int JGB = 1;

        public const int KGB = 2;

        public const int LGB = 4;

        public const int MGB = 8;

        /// <summary>
        /// NGB through YGB are unions of JGB, KGB, LGB and MGB. NGB is 1 | 2 = 3, OGB is 4 | 8 =
        /// 12, PGB is 1 | 4 = 5, QGB is 2 | 8 = 10, TGB is 2 | 4 = 6 and UGB is 1 | 8 = 9. RGB to
        /// YGB repeat those same sums.
        /// </summary>
        public const int NGB = 3;

        public const int OGB = 12;

        public const int PGB = 5;

        public const int QGB = 10;

        public const int RGB = 5;

        public const int SGB = 10;

        public const int TGB = 6;

        public const int UGB = 9;

        public const int VGB = 5;

        public const int WGB = 10;

        public const int XGB = 6;

        public const int YGB = 9;

        public const int ZGB = 1;

        public const int AHB = 2;

        public const int BHB = 3;

        public const int CHB = 4;

        public const int DHB = 5;

        public const int EHB = 0;

        public const int FHB = 1;

        public const int GHB = 2;

        public const int HHB = 4;

        public const int IHB = 8;

        public const int JHB = 16;

        public const int KHB = 0;

        public const int LHB = 1;

        public const int MHB = 2;

        public const int NHB = 3;

        public const int OHB = 4;

        public const int PHB = 0;

        public const int QHB = 1;

        public const int RHB = 2;

        public const int SHB = 4;

        public const int THB = 0;

        public const int UHB = 1;

        public const int VHB = 2;

        public const int WHB = 3;

        public const int XHB = 5;

        public const int YHB = 8;

        public const int ZHB = 16;

        public const int AIB = 256;

        public const int BIB = 512;

        public const int CIB = 1024;

        public const int DIB = 2048;

        public const int EIB = 4096;

        public const int FIB = 16384;

        public const uint dk = 32768u;

        public const int GIB = 8192;

        public const int HIB = 1;

        public const int IIB = 2;

        public const int JIB = 4;

        public const int KIB = 8;

        public const int LIB = 3;

        public const int MIB = 6;

        public const int NIB = 9;

        public const int OIB = 12;

        public const int PIB = 15;

        public const int QIB = 16;

        public const int RIB = 2048;

        public const int SIB = 4096;

        public const int TIB = 8192;

        public const int UIB = 16384;

        public const int VIB = 32768;

        public const int WIB = 0;

        public const int XIB = 1;

        public const int YIB = 2;

        public const int ZIB = 3;

        public const int AJB = 4;

        public const int BJB = 5;

        public const int CJB = 6;

        public const int DJB = 1;

        public const int EJB = 2;

        public const int FJB = 3;

        public const int GJB = 4;

        public const int HJB = 5;

        public const int IJB = 1;

        public const int JJB = 5;

        public const int KJB = 1;

        public const int LJB = 2;

        public const int MJB = 3;

        public const int NJB = 4;

        public const int OJB = 5;

        public const int PJB = 6;

        public const int QJB = 7;

        public const int RJB = 8;

        public const int SJB = 9;

        public const int TJB = 10;

        public const int UJB = 11;

        public const int VJB = 12;

        public const int WJB = 13;

        public const int XJB = 14;

        public const int YJB = 0;

        public const int ZJB = 1;

        public const int AKB = 2;

        public const int BKB = 3;

        public const int CKB = 1;

        public const int DKB = 2;

        public const int EKB = 3;

        public const int FKB = 4;

        public const int GKB = 1;

        public const int HKB = 2;

        /// <summary>
        /// dl, dm and dn are 4294967292, 4294967293 and 4294967295, the uint forms of -4, -3 and -1
        /// in 32-bit two's complement.
        /// </summary>
        public const uint dl = 4294967292u;

        public const uint dm = 4294967293u;

        public const uint dn = uint.MaxValue;

        public const uint dp = 13369376u;

        public const int IKB = 1;

        public const int JKB = 2;

        public const int KKB = 1;

        public const int LKB = 2;

        public const int MKB = 4;

        public const int NKB = 1;

        public const int OKB = 2;

        public const int PKB = 3;

        public const int QKB = 4;

        public const int RKB = 5;

        public const int SKB = 1;

        public const int TKB = 2;

        public const int UKB = 4;

        public const int VKB = 1;

        public const int WKB = 2;

        public const int XKB = 4;

        public const int YKB = 8;

        public const int ZKB = 16;

        public const int ALB = 32;

        public const int BLB = 4096;

        public const int CLB = 64;

        public const int DLB = 128;

        public const int ELB = 256;

        public const int FLB = 512;

        public const int GLB = 1;

        public const int HLB = 2;

        public const int ILB = 3;

        public const int JLB = 4;

        public const int KLB = 0;

        public const int LLB = 1;

        public const int MLB = 2;

        public const int NLB = 3;

        public const int OLB = 4;

        public const int PLB = 5;

        public const int QLB = 6;

        public const int RLB = 7;

        public const int SLB = 8;

        public const int TLB = 10;

        public const int ULB = 11;

        public const int VLB = 12;

        public const int WLB = 13;

        public const int XLB = 14;

        public const int YLB = 15;

        public const int ZLB = 16;

        public const int AMB = 17;

        public const int BMB = 18;

        public const int CMB = 19;

        public const int INB = 1;

        public const int JNB = 2;

        public const int KNB = 0;

        public const int LNB = 1;

        public const int MNB = 2;

        public const int NNB = 3;

        public const int ONB = 4;

        public const int PNB = 5;

        public const int QNB = 0;

        public const int RNB = 1;

        public const int SNB = 1;

        public const int TNB = 2;

        public const int UNB = 3;

        public const int VNB = 4;

        public const int WNB = 8;

        public const int XNB = 16;

        public const int YNB = 1;

        public const int ZNB = 2;

        public const int AOB = 3;

        public const int BOB = 4;

        public const int COB = 5;

        public const int DOB = 6;

        public const int EOB = 7;

        public const int FOB = 8;

        public const int GOB = 9;

        public const int HOB = 10;

        public const int IOB = 11;

        /// <summary>
        /// dq and dr are both 0, and ds through en are the single bits from 1 up to 2097152. eo at
        /// 268435456 breaks that order before ep at 4194304.
        /// </summary>
        public const uint dq = 0u;

        public const uint dr = 0u;

        public const uint ds = 1u;

        public const uint dt = 2u;

        public const uint du = 4u;

        public const uint dv = 8u;

        public const uint dw = 16u;

        public const uint dx = 32u;

        public const uint dy = 64u;

        public const uint dz = 128u;

        public const uint ea = 256u;

        public const uint eb = 512u;

        public const uint ec = 1024u;

        public const uint ed = 2048u;

        public const uint ee = 4096u;

        public const uint ef = 8192u;

        public const uint eg = 16384u;

        public const uint eh = 32768u;

        public const uint ei = 65536u;

        public const uint ej = 131072u;

        public const uint ek = 262144u;

        public const uint el = 524288u;

        public const uint em = 1048576u;

        public const uint en = 2097152u;

        public const uint eo = 268435456u;

        public const uint ep = 4194304u;

        public const int JOB = 0;

        public const int KOB = 1;

        public const int LOB = 2;

        public const int MOB = 4;

        public const int NOB = 8;

        public const int OOB = 16;

        public const int POB = 32;

        public const int QOB = 64;

        public const int ROB = 128;

        public const int SOB = 4096;

        public const int TOB = 8192;

        public const int UOB = 16384;

        public const int VOB = 32768;

        public const int WOB = 0;

        public const int XOB = 1;

        public const int YOB = 2;

        public const int ZOB = 3;

        public const int APB = 2;

        public const int BPB = 8;

        public const int CPB = 0;

        public const int DPB = 1;

        public const int EPB = 16;

        public const int FPB = 32;

        public const int GPB = 64;

        public const int HPB = 2;

        public const int IPB = 4;

        /// <summary>
        /// JPB is 256 | 512 | 1024 | 2048 = 3840.
        /// </summary>
        public const int JPB = 3840;

        public const int KPB = 4096;

        public const int LPB = 8192;

        public const int MPB = 16384;

        public const int NPB = 4;

        public const int OPB = 2;

        public const int PPB = 4;

        public const int QPB = 32512;

        public const int RPB = 32513;

        public const int SPB = 32514;

        public const int TPB = 32515;

        public const int UPB = 32516;

        public const int VPB = 32642;

        public const int WPB = 32643;

        public const int XPB = 32644;

        public const int YPB = 32645;

        public const int ZPB = 32646;

        public const int AQB = 32648;

        public const int BQB = 32649;

        public const int CQB = 32650;

        public const int DQB = 32651;

        public const int EQB = 0;

        public const int FQB = 1;

        public const int GQB = 2;

        /// <summary>
        /// HQB equals 7 shifted left by 16 bits: 7 × 65536 = 458752.
        /// </summary>
        public const int HQB = 458752;

        public const int IQB = 0;

        public const int JQB = 2;

        public const int KQB = 42;

        public const int LQB = 72;

        public const int MQB = 1;

        public const int NQB = 2;

        public const int OQB = 3;

        public const int PQB = 0;

        public const int QQB = 1;

        public const int RQB = 1;

        public const int SQB = 2;

        public const int TQB = 4;

        public const int UQB = 0;

        public const int VQB = 1;

        public const int WQB = 1;

        public const int XQB = 2;

        public const int YQB = 3;

        public const int ZQB = 4;

        public const int ARB = 5;

        public const int BRB = 6;

        public const int CRB = 7;

        public const int DRB = 8;

        public const int ERB = 9;

        public const int FRB = 10;

        public const int GRB = 11;

        public const int HRB = 12;

        public const int IRB = 0;

        public const int JRB = 1;

        public const int KRB = 2;

        public const int LRB = 1;

        public const int MRB = 2;

        public const int NRB = 4;

        public const int ORB = 1;

        public const int PRB = 1;

        public const int QRB = 2;

        public const int RRB = 4;

        public const int SRB = 8;

        /// <summary>
        /// TRB is PRB | QRB | RRB | SRB: 1 + 2 + 4 + 8 = 15.
        /// </summary>
        public const int TRB = 15;

        public const int URB = 1;

        public const int VRB = 1;

        public const int WRB = 2;

        public const int XRB = 4;

        public const int YRB = 8;

        public const int ZRB = 16;

        public const int ASB = 65536;

        public const int BSB = 131072;

        public const int CSB = 262144;

        public const int DSB = 524288;

        /// <summary>
        /// Imports from ssapihook.dll by ordinal: an EntryPoint of the form #n makes the runtime
        /// bind export number n rather than a name. These declarations stay correct only while that
        /// library keeps the same ordinal numbering. C# tells same-named imports apart by parameter
        /// list, so A(int), A() and A(ref LI) are separate imports of ordinals 1, 2 and 6.
        /// </summary>
        [DllImport("ssapihook.dll", EntryPoint = "#1")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(int A);

        [DllImport("ssapihook.dll", EntryPoint = "#2")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A();

        [DllImport("ssapihook.dll", EntryPoint = "#3")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(int A);

        [DllImport("ssapihook.dll", EntryPoint = "#4")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(BI A);

        [DllImport("ssapihook.dll", EntryPoint = "#5")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B();

        [DllImport("ssapihook.dll", EntryPoint = "#6")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(ref LI A);

        [DllImport("ssapihook.dll", EntryPoint = "#7")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool C();

        /// <summary>
        /// The int array is marshaled as a pointer to its first element, and no length travels with
        /// it. Any count the native side needs must come from the array's own contents or from an
        /// earlier call.
        /// </summary>
        [DllImport("ssapihook.dll", EntryPoint = "#8")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(int[] A);

        [DllImport("ssapihook.dll", EntryPoint = "#9")]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool D(int A, int B);

        [DllImport("ssapihook.dll", EntryPoint = "#10")]
        [SuppressUnmanagedCodeSecurity]
        public static extern uint A(uint A);

        /// <summary>
        /// bool parameters without MarshalAs marshal as a 4-byte Win32 BOOL, 1 for true and 0 for
        /// false. This applies to every bool argument in the ssapihook group.
        /// </summary>
        [DllImport("ssapihook.dll", EntryPoint = "#11")]
        [SuppressUnmanagedCodeSecurity]
        public static extern uint A(IntPtr A, bool B);

        [DllImport("ssapihook.dll", EntryPoint = "#12")]
        [SuppressUnmanagedCodeSecurity]
        public static extern uint B(IntPtr A, bool B);

        [DllImport("ssapihook.dll", EntryPoint = "#13")]
        [SuppressUnmanagedCodeSecurity]
        public static extern uint A(bool A);

        [DllImport("ssapihook.dll", EntryPoint = "#14")]
        [SuppressUnmanagedCodeSecurity]
        public static extern int yj(int A);

        [DllImport("ssapihook.dll", EntryPoint = "#15")]
        [SuppressUnmanagedCodeSecurity]
        public static extern int yo(IntPtr A, bool B);

        [DllImport("ssapihook.dll", EntryPoint = "#16")]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, int B, bool C);

        [DllImport("ssapihook.dll", EntryPoint = "#17")]
        [SuppressUnmanagedCodeSecurity]
        public static extern int B(IntPtr A, int B, bool C);

        /// <summary>
        /// Returns a module handle, or IntPtr.Zero on failure. SetLastError = true makes the
        /// runtime save the error code right after the call, so Marshal.GetLastWin32Error can read
        /// it. B is reserved by the native API and should be IntPtr.Zero. Balance each successful
        /// load with C(IntPtr), which is FreeLibrary, or the module stays loaded.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "LoadLibraryExW", CharSet = CharSet.Unicode, SetLastError = true, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(string A, IntPtr B, uint C);

        /// <summary>
        /// [Out] copies the characters back into B. C is B's capacity in characters, and the return
        /// value is the number written, not counting the terminator, so new string(B, 0, result)
        /// gives the path. When the path does not fit, the return equals C and the text is cut off.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "GetModuleFileNameW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, [Out] char[] B, int C);

        /// <summary>
        /// Each call lowers the module's load count by one. The module is unloaded only when the
        /// count reaches zero, so every handle from the LoadLibraryExW import needs exactly one
        /// release.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "FreeLibrary", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool C(IntPtr A);

        [DllImport("kernel32.dll", EntryPoint = "GetVersionExW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        public static extern bool A(ref HC A);

        /// <summary>
        /// Native id of the calling OS thread. It is the value A(uint, UB, IntPtr), the
        /// EnumThreadWindows import, expects as its first argument to list that thread's windows.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "GetCurrentThreadId", ExactSpelling = true)]
        public static extern uint yi();

        /// <summary>
        /// Reads the calling thread's last error directly. The runtime may change that value
        /// between two P/Invoke calls, so for imports marked SetLastError = true the saved value
        /// from Marshal.GetLastWin32Error is the one to read.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "GetLastError", ExactSpelling = true)]
        public static extern uint yk();

        /// <summary>
        /// Fills KC and returns the paint DC, which also lands in KC's first field. Each successful
        /// call must be followed by yq on the same window with the same KC, and that DC must not be
        /// passed to ReleaseDC.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "BeginPaint", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, out KC B);

        /// <summary>
        /// Ends the painting started by BeginPaint and returns the DC to the system. After this the
        /// DC handle in KC must not be used again.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "EndPaint", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool yq(IntPtr A, ref KC B);

        [DllImport("user32.dll", EntryPoint = "WindowFromDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr yp(IntPtr A);

        /// <summary>
        /// C is a brush handle. The fill covers from eq and er up to, but not including, es and et,
        /// so a WB of 0, 0, 10, 10 paints a 10 by 10 block.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "FillRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, ref WB B, IntPtr C);

        [DllImport("user32.dll", EntryPoint = "DrawFocusRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, ref WB B);

        /// <summary>
        /// C and D are flag words for the edge style and for which sides to draw. With the adjust
        /// flag, the rectangle is shrunk in place to the area inside the drawn edge.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "DrawEdge", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(IntPtr A, ref WB B, int C, int D);

        [DllImport("user32.dll", EntryPoint = "LoadBitmapW", CharSet = CharSet.Unicode, SetLastError = true, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, string B);

        /// <summary>
        /// Returns a handle whose kind depends on C. D and E are the wanted width and height; 0 for
        /// both keeps the resource's own size. F holds the load flags. Free the handle with the
        /// delete call that matches its kind.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "LoadImageW", CharSet = CharSet.Unicode, SetLastError = true, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr B(IntPtr A, string B, uint C, int D, int E, uint F);

        /// <summary>
        /// After a successful call the system owns region B, so the caller must not delete or reuse
        /// that handle. If the call fails, the caller still owns it. C true redraws the window
        /// right away.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetWindowRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int C(IntPtr A, IntPtr B, bool C);

        /// <summary>
        /// Forwards a message to a window procedure A, typically the one returned when
        /// SetWindowLongPtrW or SetWindowLongW replaced it. Calling through here rather than
        /// invoking the pointer directly lets the system translate for a procedure of the other
        /// character width.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "CallWindowProcW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, IntPtr B, int C, IntPtr D, IntPtr E);

        /// <summary>
        /// GetWindowLongW exists in both 32- and 64-bit user32, but it returns only 32 bits.
        /// Pointer-sized values such as a window procedure need B(IntPtr, int), which is
        /// GetWindowLongPtrW, in a 64-bit process. That export is absent from 32-bit user32, so
        /// callers choose by IntPtr.Size.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetWindowLongW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, int B);

        [DllImport("user32.dll", EntryPoint = "GetWindowLongPtrW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr B(IntPtr A, int B);

        /// <summary>
        /// GetClassLongW and D(IntPtr, int), which is GetClassLongPtrW, split by process width the
        /// same way as the window-long pair above.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetClassLongW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr C(IntPtr A, int B);

        [DllImport("user32.dll", EntryPoint = "GetClassLongPtrW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr D(IntPtr A, int B);

        /// <summary>
        /// Returns the previous value at index B. When that index is the window procedure, keep the
        /// returned pointer to forward messages through CallWindowProcW, and put it back before the
        /// replacement delegate is released.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetWindowLongPtrW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr B(IntPtr A, int B, IntPtr C);

        /// <summary>
        /// This overload marshals an RB delegate into a native function pointer. The pointer stays
        /// valid only while the delegate object itself is kept alive.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetWindowLongPtrW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, int B, RB C);

        /// <summary>
        /// SetWindowLongW stores 32 bits only. The three overloads taking int, RB and IntPtr all
        /// bind the same export and suit a 32-bit process, where pointers are 32 bits.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetWindowLongW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr D(IntPtr A, int B, int C);

        [DllImport("user32.dll", EntryPoint = "SetWindowLongW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr B(IntPtr A, int B, RB C);

        [DllImport("user32.dll", EntryPoint = "SetWindowLongW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr C(IntPtr A, int B, IntPtr C);

        /// <summary>
        /// B must be an existing region, for example one from L(int, int, int, int). Native code
        /// copies the window's region into it, and the return value gives the region's kind, 0 when
        /// there is none or on error.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetWindowRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int E(IntPtr A, IntPtr B);

        /// <summary>
        /// A null string marshals as a null pointer, which matches any class or title. The IntPtr
        /// overload C(string, IntPtr) lets the second argument be a raw pointer value instead.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "FindWindowW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(string A, string B);

        [DllImport("user32.dll", EntryPoint = "FindWindowW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr C(string A, IntPtr B);

        /// <summary>
        /// Returns a DC covering the whole window, including its non-client area, with its origin
        /// at the window's top-left corner. Return it with F(IntPtr, IntPtr) on the same window.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetWindowDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr E(IntPtr A);

        /// <summary>
        /// Writes the full window rectangle in screen coordinates, so C and D of the result give
        /// the outer size.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetWindowRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int yr(IntPtr A, ref WB B);

        /// <summary>
        /// Writes the client rectangle in client coordinates, where eq and er are always 0, so es
        /// and et equal the client width and height.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetClientRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int B(IntPtr A, ref WB B);

        /// <summary>
        /// Returns nonzero when part of the window awaits repainting, and writes the bounding box
        /// of that area into B. C true also erases the background of that area.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetUpdateRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, ref WB B, bool C);

        [DllImport("user32.dll", EntryPoint = "UpdateWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool D(IntPtr A);

        /// <summary>
        /// B must be an existing region, which receives a copy of the update region. C true also
        /// erases the background.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetUpdateRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int D(IntPtr A, IntPtr B, bool C);

        /// <summary>
        /// A DC from F(IntPtr), E(IntPtr) or A(IntPtr, IntPtr, uint) goes back through F(IntPtr,
        /// IntPtr) with the same window. W(IntPtr), which is DeleteDC, is for DCs the caller
        /// created, not these.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr F(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "GetDCEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, IntPtr B, uint C);

        [DllImport("user32.dll", EntryPoint = "ReleaseDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int F(IntPtr A, IntPtr B);

        /// <summary>
        /// Converts B in place from screen coordinates to A's client coordinates, and returns
        /// nonzero on success.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "ScreenToClient", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, ref XB B);

        [DllImport("user32.dll", EntryPoint = "ClientToScreen", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int B(IntPtr A, ref XB B);

        /// <summary>
        /// With a WB and D = 2, the rectangle is treated as two points, its near and far corners,
        /// and both are mapped in place. Mapping 10, 20, 30, 40 from a window whose client origin
        /// sits at screen 100, 50 to B = IntPtr.Zero, the screen, gives 110, 70, 130, 90.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "MapWindowPoints", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, IntPtr B, ref WB C, int D);

        [DllImport("user32.dll", EntryPoint = "MapWindowPoints", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, IntPtr B, ref XB C, int D);

        /// <summary>
        /// G is the flag word that says which of position, size and Z order to apply. B is the
        /// window to place this one after in Z order.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetWindowPos", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(IntPtr A, IntPtr B, int C, int D, int E, int F, uint G);

        /// <summary>
        /// Queues the message and returns at once, so any pointer in C or D must stay valid until
        /// the receiver handles it. The SendMessageW overloads below return only after the receiver
        /// has finished.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "PostMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(IntPtr A, uint B, int C, uint D);

        [DllImport("user32.dll", EntryPoint = "PostMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool C(IntPtr A, uint B, IntPtr C, IntPtr D);

        [DllImport("user32.dll", EntryPoint = "PostMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, uint B, int C, IntPtr D);

        /// <summary>
        /// A(IntPtr, uint, int, int) keeps only 32 bits of the reply and of lParam. When the reply
        /// or lParam may be a pointer in a 64-bit process, use an overload with IntPtr in those
        /// positions.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, uint B, int C, int D);

        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr B(IntPtr A, uint B, int C, IntPtr D);

        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr za(IntPtr A, uint B, IntPtr C, IntPtr D);

        /// <summary>
        /// The ref overloads pass the structure's address. The receiver may write into it, and the
        /// changes are copied back before the call returns.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, uint B, int C, ref WB D);

        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, uint B, int C, ref NC D);

        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, uint B, int C, ref MC D);

        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, uint B, int C, ref OC D);

        [DllImport("user32.dll", EntryPoint = "SendMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr A(IntPtr A, uint B, int C, ref XC D);

        /// <summary>
        /// Returns true when a message was available. E decides whether that message is removed
        /// from the queue, and C and D bound the accepted message numbers, with 0 and 0 meaning all
        /// of them.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "PeekMessageW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(out FC A, IntPtr B, int C, int D, int E);

        /// <summary>
        /// Returns the previous cursor, which can be restored with a second call once a temporary
        /// cursor is no longer needed.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetCursor", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr G(IntPtr A);

        /// <summary>
        /// Capture set here lasts until F(), which is ReleaseCapture, runs or another window takes
        /// it. yl() tells which window holds it now.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetCapture", ExactSpelling = true)]
        public static extern IntPtr H(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "SetMenu", ExactSpelling = true)]
        public static extern bool yu(IntPtr A, IntPtr B);

        [DllImport("user32.dll", EntryPoint = "GetCapture", ExactSpelling = true)]
        public static extern IntPtr yl();

        /// <summary>
        /// Returns the timer id, or zero on failure. With a non-zero window A, the id passed in B
        /// is used as is, and killing it needs that same window and id. D is a native callback
        /// pointer, or IntPtr.Zero to receive timer messages in the window instead.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetTimer", ExactSpelling = true)]
        public static extern UIntPtr G(IntPtr A, UIntPtr B, int C, IntPtr D);

        [DllImport("user32.dll", EntryPoint = "KillTimer", ExactSpelling = true)]
        public static extern bool A(IntPtr A, UIntPtr B);

        [DllImport("user32.dll", EntryPoint = "ReleaseCapture", ExactSpelling = true)]
        public static extern bool F();

        [DllImport("user32.dll", EntryPoint = "IsMenu", ExactSpelling = true)]
        public static extern bool yv(IntPtr A);

        /// <summary>
        /// Returns -1 for an item that opens a submenu, or for a position with no item.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetMenuItemID", ExactSpelling = true)]
        public static extern int ys(IntPtr A, int B);

        [DllImport("user32.dll", EntryPoint = "GetMenuState", ExactSpelling = true)]
        public static extern int D(IntPtr A, uint B, uint C);

        [DllImport("user32.dll", EntryPoint = "IsWindowEnabled", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool yx(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "IsWindowVisible", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool zb(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "IsWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool zc(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "IsIconic", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool I(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "IsZoomed", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool J(IntPtr A);

        /// <summary>
        /// yw marks one rectangle for repaint, and I(IntPtr, IntPtr, bool) takes IntPtr.Zero to
        /// mark the whole client area. C true erases the background when painting begins.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "InvalidateRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool yw(IntPtr A, ref WB B, bool C);

        [DllImport("user32.dll", EntryPoint = "InvalidateRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool I(IntPtr A, IntPtr B, bool C);

        /// <summary>
        /// Removes a rectangle from the update area, so it is not repainted. G(IntPtr, IntPtr) with
        /// IntPtr.Zero validates the whole client area.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "ValidateRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool C(IntPtr A, ref WB B);

        [DllImport("user32.dll", EntryPoint = "ValidateRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool G(IntPtr A, IntPtr B);

        /// <summary>
        /// Requests a one-shot notice. Once the leave or hover notice is delivered, tracking ends,
        /// and it must be requested again for the next one.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "TrackMouseEvent", ExactSpelling = true)]
        public static extern bool A(ref IC A);

        [DllImport("user32.dll", EntryPoint = "EnableScrollBar", ExactSpelling = true)]
        public static extern bool A(IntPtr A, int B, uint C);

        [DllImport("user32.dll", EntryPoint = "ShowScrollBar", ExactSpelling = true)]
        public static extern bool E(IntPtr A, int B, bool C);

        /// <summary>
        /// B chooses which scroll bar of window A, or a scroll-bar control itself, the position,
        /// range and enable calls act on.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetScrollPos", ExactSpelling = true)]
        public static extern int yt(IntPtr A, int B);

        [DllImport("user32.dll", EntryPoint = "SetScrollPos", ExactSpelling = true)]
        public static extern int C(IntPtr A, int B, int C, bool D);

        [DllImport("user32.dll", EntryPoint = "GetScrollRange", ExactSpelling = true)]
        public static extern bool D(IntPtr A, int B, ref int C, ref int D);

        [DllImport("user32.dll", EntryPoint = "SetScrollRange", ExactSpelling = true)]
        public static extern int K(IntPtr A, int B, int C, int D, bool E);

        [DllImport("user32.dll", EntryPoint = "GetScrollInfo", ExactSpelling = true)]
        public static extern bool A(IntPtr A, int B, ref JJ C);

        [DllImport("user32.dll", EntryPoint = "SetScrollInfo", ExactSpelling = true)]
        public static extern int A(IntPtr A, int B, ref JJ C, bool D);

        /// <summary>
        /// B false returns the window's own copy of the system menu, for reading or changing. B
        /// true resets that menu to the default and returns IntPtr.Zero.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetSystemMenu", ExactSpelling = true)]
        public static extern IntPtr H(IntPtr A, bool B);

        [DllImport("user32.dll", EntryPoint = "DestroyMenu", ExactSpelling = true)]
        public static extern bool L(IntPtr A);

        /// <summary>
        /// Runs a modal menu loop and returns only when the menu closes. With the flag that returns
        /// the command, the result is the chosen item id, or 0 when nothing was chosen.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "TrackPopupMenu", ExactSpelling = true)]
        public static extern int B(IntPtr A, uint B, int C, int D, int E, IntPtr F, IntPtr G);

        /// <summary>
        /// The Ex form takes no reserved rectangle argument. F may point to a structure of screen
        /// areas the menu should avoid covering, or be IntPtr.Zero.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "TrackPopupMenuEx", ExactSpelling = true)]
        public static extern int C(IntPtr A, uint B, int C, int D, IntPtr E, IntPtr F);

        /// <summary>
        /// D(IntPtr, int, int, uint) narrows both message parameters to 32 bits. H keeps them
        /// pointer-sized, which matters in a 64-bit process for messages whose lParam carries an
        /// address.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "DefWindowProcW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr D(IntPtr A, int B, int C, uint D);

        [DllImport("user32.dll", EntryPoint = "DefWindowProcW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr H(IntPtr A, int B, IntPtr C, IntPtr D);

        /// <summary>
        /// B is the child to start after, or IntPtr.Zero to start at the first child. The overloads
        /// differ only in whether class and title go as a string or a raw pointer.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "FindWindowExW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr E(IntPtr A, IntPtr B, IntPtr C, IntPtr D);

        [DllImport("user32.dll", EntryPoint = "FindWindowExW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr D(IntPtr A, IntPtr B, string C, IntPtr D);

        [DllImport("user32.dll", EntryPoint = "FindWindowExW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr E(IntPtr A, IntPtr B, IntPtr C, string D);

        /// <summary>
        /// D is the flag word that picks invalidation, erasing and how far the update spreads to
        /// child windows. The ref WB overload limits the redraw to one rectangle, and C can give a
        /// region instead.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "RedrawWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool D(IntPtr A, IntPtr B, IntPtr C, uint D);

        [DllImport("user32.dll", EntryPoint = "RedrawWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, ref WB B, IntPtr C, uint D);

        [DllImport("user32.dll", EntryPoint = "GetParent", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr zf(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "GetFocus", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr ze();

        [DllImport("user32.dll", EntryPoint = "GetAncestor", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr E(IntPtr A, uint B);

        /// <summary>
        /// yy may report more characters than B later receives. Allocate yy(h) + 1 characters to
        /// leave room for the terminator, and trust the count that B(IntPtr, char[], int) returns:
        /// for a title "Save", yy gives 4, the buffer needs 5, and B returns 4.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetWindowTextLengthW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int yy(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "GetWindowTextW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int B(IntPtr A, char[] B, int C);

        /// <summary>
        /// B is a color key, C a constant alpha from 0 to 255, and D says which of the two apply.
        /// This only takes effect on a window that has the layered style.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetLayeredWindowAttributes", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, int B, byte C, uint D);

        [DllImport("user32.dll", EntryPoint = "UpdateLayeredWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, IntPtr B, ref XB C, ref YB D, IntPtr E, ref XB F, int G, ref WC H, uint I);

        /// <summary>
        /// This overload takes D as an IntPtr, so IntPtr.Zero can be passed to keep the window's
        /// current size.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "UpdateLayeredWindow", ExactSpelling = true)]
        public static extern bool A(IntPtr A, IntPtr B, ref XB C, IntPtr D, IntPtr E, ref XB F, int G, ref WC H, uint I);

        /// <summary>
        /// Grows A in place from a client rectangle to the full window rectangle for window style B
        /// and extended style D. C says whether the window has a menu bar.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "AdjustWindowRectEx", ExactSpelling = true)]
        public static extern bool B(ref WB A, int B, bool C, int D);

        [DllImport("user32.dll", EntryPoint = "DrawIconEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(IntPtr A, int B, int C, IntPtr D, int E, int F, int G, IntPtr H, uint I);

        /// <summary>
        /// C is the text length in characters, or -1 for a null-terminated string. D is read and
        /// may be written back, for example when measuring, so it is passed by ref.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "DrawTextW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, string B, int C, ref WB D, uint E);

        /// <summary>
        /// The IntPtr overload takes a native buffer, which is needed when a flag lets DrawTextW
        /// rewrite the text. Changes to a marshaled string copy would be lost.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "DrawTextW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, IntPtr B, int C, ref WB D, uint E);

        [DllImport("user32.dll", EntryPoint = "GetWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr F(IntPtr A, uint B);

        /// <summary>
        /// C is B's capacity in characters, and the return value is the number of characters copied
        /// without the terminator, or 0 on failure.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetClassNameW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int C(IntPtr A, [Out] char[] B, int C);

        [DllImport("user32.dll", EntryPoint = "GetSystemMetrics", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int K(int A);

        [DllImport("user32.dll", EntryPoint = "GetComboBoxInfo", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, ref RC B);

        /// <summary>
        /// This affects the whole process for its lifetime, and there is no call to undo it.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "DisableProcessWindowsGhosting", ExactSpelling = true)]
        public static extern bool I();

        /// <summary>
        /// Only one window in the system can be locked at a time, and IntPtr.Zero unlocks it.
        /// Painting held back during the lock is done once it is released.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "LockWindowUpdate", ExactSpelling = true)]
        public static extern bool M(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "HiliteMenuItem", ExactSpelling = true)]
        public static extern bool J(IntPtr A, IntPtr B, int C, int D);

        /// <summary>
        /// D receives the item's rectangle in screen coordinates. A is the window that owns menu B,
        /// and C is the zero-based item position.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetMenuItemRect", ExactSpelling = true)]
        public static extern bool A(IntPtr A, IntPtr B, int C, out WB D);

        /// <summary>
        /// D is the capacity of C in characters and must not exceed C.Capacity. E chooses whether B
        /// is read as a position or as a command id.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetMenuStringW", ExactSpelling = true)]
        public static extern int A(IntPtr A, int B, [Out][MarshalAs(UnmanagedType.LPWStr)] StringBuilder C, int D, int E);

        [DllImport("user32.dll", EntryPoint = "GetCursor", ExactSpelling = true)]
        public static extern IntPtr G();

        [DllImport("user32.dll", EntryPoint = "GetCursorPos", ExactSpelling = true)]
        public static extern bool A(out XB A);

        /// <summary>
        /// B is passed as an IntPtr, so a small integer resource id can go where a string pointer
        /// would. With A = IntPtr.Zero, it refers to the system's shared cursors and icons.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "LoadCursorW", ExactSpelling = true)]
        public static extern IntPtr H(IntPtr A, IntPtr B);

        [DllImport("user32.dll", EntryPoint = "LoadIconW", ExactSpelling = true)]
        public static extern IntPtr I(IntPtr A, IntPtr B);

        /// <summary>
        /// Returns whether the window was visible before the call, not whether the call succeeded.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "ShowWindow", ExactSpelling = true)]
        public static extern bool E(IntPtr A, int B);

        /// <summary>
        /// Start with G(int), passing the expected window count. Pass the handle to each G(IntPtr,
        /// ...) call and replace it with the returned handle, since the batch may be reallocated.
        /// Finish with N(IntPtr), which moves all windows at once. If any step returns IntPtr.Zero,
        /// the batch is gone and must not be finished.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "BeginDeferWindowPos", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr G(int A);

        [DllImport("user32.dll", EntryPoint = "EndDeferWindowPos", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool N(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "DeferWindowPos", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr G(IntPtr A, IntPtr B, IntPtr C, int D, int E, int F, int G, uint H);

        [DllImport("user32.dll", EntryPoint = "GetDesktopWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr J();

        [DllImport("user32.dll", EntryPoint = "GetMenuItemCount", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int zd(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "GetMenu", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr zh(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "BringWindowToTop", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool O(IntPtr A);

        [DllImport("user32.dll", EntryPoint = "PostQuitMessage", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern void yg(int A);

        /// <summary>
        /// Each property set with A(IntPtr, string, IntPtr) should be removed with G(IntPtr,
        /// string) before the window is destroyed. The stored IntPtr is opaque to the system, which
        /// never frees what it points to.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetPropW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr F(IntPtr A, string B);

        [DllImport("user32.dll", EntryPoint = "SetPropW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, string B, IntPtr C);

        [DllImport("user32.dll", EntryPoint = "RemovePropW", CharSet = CharSet.Unicode, ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr G(IntPtr A, string B);

        [DllImport("user32.dll", EntryPoint = "TileWindows", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern short A(IntPtr A, uint B, IntPtr C, uint D, IntPtr E);

        /// <summary>
        /// The UB delegate only has to stay alive for this one call, since the enumeration finishes
        /// before the call returns.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "EnumThreadWindows", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(uint A, UB B, IntPtr C);

        [DllImport("user32.dll", EntryPoint = "EnumChildWindows", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, VB B, IntPtr C);

        /// <summary>
        /// The high bit of the result is set while the key is down, so a negative short means
        /// pressed, and the low bit is the toggle state. For example, -127 means down and toggled.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetKeyState", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern short yh(int A);

        [DllImport("user32.dll", EntryPoint = "SetForegroundWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool P(IntPtr A);

        /// <summary>
        /// Redraws the menu bar of window A. It is needed after the menu has been changed, or the
        /// bar keeps showing the old items.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "DrawMenuBar", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool Q(IntPtr A);

        /// <summary>
        /// C false means B is a command id, and true means B is a zero-based position. [In][Out]
        /// copies what native code writes back into the QC object.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetMenuItemInfoW", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, int B, bool C, [In][Out] QC D);

        [DllImport("user32.dll", EntryPoint = "SetMenuItemInfoW", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(IntPtr A, int B, bool C, QC D);

        [DllImport("user32.dll", EntryPoint = "GetWindowPlacement", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, ref DC B);

        /// <summary>
        /// [In] keeps the marshaler from copying anything back into the caller's DC after the call.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SetWindowPlacement", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(IntPtr A, [In] ref DC B);

        /// <summary>
        /// C is 0 for the bar itself, or a 1-based item index for one item's rectangle.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "GetMenuBarInfo", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, uint B, int C, ref SC D);

        /// <summary>
        /// Asks window A to draw itself into DC B, and C is the flag word. SetLastError is set, so
        /// Marshal.GetLastWin32Error reports why a call returned false.
        /// </summary>
        [DllImport("User32.dll", EntryPoint = "PrintWindow", SetLastError = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool C(IntPtr A, IntPtr B, uint C);

        /// <summary>
        /// B is the animation time in milliseconds, and C holds the flags that select the effect
        /// and whether the window is shown or hidden.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "AnimateWindow", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool R(IntPtr A, int B, int C);

        /// <summary>
        /// D controls whether a change is saved to the user profile and broadcast. For a read, pass
        /// 0.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SystemParametersInfoW", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(uint A, uint B, ref ZC C, uint D);

        /// <summary>
        /// Only a copy of region B is selected into DC A, so the caller keeps ownership of B and
        /// may delete it after this call.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "SelectClipRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int zi(IntPtr A, IntPtr B);

        /// <summary>
        /// B must be an existing region, which receives a copy. The result is 1 when a region was
        /// copied, 0 when the DC has no clip region, and -1 on error.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GetClipRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int J(IntPtr A, IntPtr B);

        /// <summary>
        /// A receives the result and must already exist, and it may be the same handle as B or C. D
        /// is the combine mode, and the return value gives the resulting region's complexity, or 0
        /// on error.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "CombineRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int K(IntPtr A, IntPtr B, IntPtr C, int D);

        /// <summary>
        /// Coordinates are logical units. The area from B, C up to but not including D, E is
        /// intersected with the clip region, and ExcludeClipRect below removes the same kind of
        /// area instead.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "IntersectClipRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int I(IntPtr A, int B, int C, int D, int E);

        [DllImport("gdi32.dll", EntryPoint = "ExcludeClipRect", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int J(IntPtr A, int B, int C, int D, int E);

        [DllImport("gdi32.dll", EntryPoint = "OffsetRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int K(IntPtr A, int B, int C);

        /// <summary>
        /// Reuses existing region A as a plain rectangle, which avoids creating and deleting a new
        /// region handle on every update.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "SetRectRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool S(IntPtr A, int B, int C, int D, int E);

        /// <summary>
        /// B must be an existing region that receives a copy. The result is 1 on success, 0 when
        /// there is none, and -1 on error.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GetRandomRgn", ExactSpelling = true)]
        public static extern int M(IntPtr A, IntPtr B, int C);

        [DllImport("gdi32.dll", EntryPoint = "GetRgnBox", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int zg(IntPtr A, out WB B);

        [DllImport("gdi32.dll", EntryPoint = "GetClipBox", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int D(IntPtr A, out WB B);

        [DllImport("gdi32.dll", EntryPoint = "ExtSelectClipRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int N(IntPtr A, IntPtr B, int C);

        /// <summary>
        /// The caller owns the result and frees it with V(IntPtr), unless ownership has passed to
        /// the system through the SetWindowRgn import.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "CreateRectRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr L(int A, int B, int C, int D);

        [DllImport("gdi32.dll", EntryPoint = "Rectangle", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool T(IntPtr A, int B, int C, int D, int E);

        [DllImport("gdi32.dll", EntryPoint = "FillRgn", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool U(IntPtr A, IntPtr B, IntPtr C);

        /// <summary>
        /// Returns the object previously selected. Put it back before freeing the new object with
        /// V(IntPtr), because an object still selected into a DC is not deleted.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "SelectObject", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr M(IntPtr A, IntPtr B);

        [DllImport("gdi32.dll", EntryPoint = "DeleteObject", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool V(IntPtr A);

        /// <summary>
        /// Only for DCs the caller created. Any object selected into it should be swapped back out
        /// first, so that the object can be freed.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "DeleteDC", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool W(IntPtr A);

        /// <summary>
        /// LineTo below draws up to, but not including, its end point, and leaves that point as the
        /// new current position for the next segment.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "MoveToEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool K(IntPtr A, int B, int C, IntPtr D);

        [DllImport("gdi32.dll", EntryPoint = "MoveToEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, int B, int C, ref XB D);

        [DllImport("gdi32.dll", EntryPoint = "LineTo", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool X(IntPtr A, int B, int C);

        /// <summary>
        /// The color takes effect only while the DC's own stock pen is selected, and the previous
        /// color is returned.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "SetDCPenColor", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int N(IntPtr A, int B);

        [DllImport("gdi32.dll", EntryPoint = "CreateSolidBrush", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr L(int A);

        /// <summary>
        /// SetPixelV does not report the color actually used. SetPixel returns that color, or -1 on
        /// failure.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "SetPixelV", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool F(IntPtr A, int B, int C, int D);

        [DllImport("gdi32.dll", EntryPoint = "SetPixel", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int O(IntPtr A, int B, int C, int D);

        [DllImport("gdi32.dll", EntryPoint = "GetViewportOrgEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool yz(IntPtr A, ref XB B);

        [DllImport("gdi32.dll", EntryPoint = "GetDCOrgEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool C(IntPtr A, out XB B);

        /// <summary>
        /// Adds B and C to the current origin, and the ref overload also returns the old origin.
        /// Restore it afterwards, or later drawing on the same DC stays shifted.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "OffsetViewportOrgEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool D(IntPtr A, int B, int C, ref XB D);

        [DllImport("gdi32.dll", EntryPoint = "OffsetViewportOrgEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool L(IntPtr A, int B, int C, IntPtr D);

        [DllImport("gdi32.dll", EntryPoint = "SetViewportOrgEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool E(IntPtr A, int B, int C, ref XB D);

        [DllImport("gdi32.dll", EntryPoint = "SetViewportOrgEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool M(IntPtr A, int B, int C, IntPtr D);

        [DllImport("gdi32.dll", EntryPoint = "SetWindowOrgEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool F(IntPtr A, int B, int C, out XB D);

        /// <summary>
        /// SetBkColor, SetTextColor and SetBkMode each return the previous value, which can be
        /// passed back later to leave the DC as it was found.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "SetBkColor", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int P(IntPtr A, int B);

        [DllImport("gdi32.dll", EntryPoint = "SetTextColor", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int Q(IntPtr A, int B);

        [DllImport("gdi32.dll", EntryPoint = "SetBkMode", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int R(IntPtr A, int B);

        /// <summary>
        /// Stock objects belong to the system and need no DeleteObject.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GetStockObject", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr M(int A);

        [DllImport("gdi32.dll", EntryPoint = "GetCurrentObject", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern IntPtr K(IntPtr A, int B);

        [DllImport("gdi32.dll", EntryPoint = "GetTextMetricsW", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, ref YC B);

        /// <summary>
        /// B is the buffer size in bytes, here Marshal.SizeOf(typeof(AC)). The return value is the
        /// number of bytes written, or 0 on failure.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GetObjectW", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int A(IntPtr A, int B, ref AC C);

        /// <summary>
        /// Runs any drawing this thread has batched, before results are read some other way, for
        /// example through a direct pointer to bitmap bits.
        /// </summary>
        [DllImport("gdi32.dll", EntryPoint = "GdiFlush", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool N();

        /// <summary>
        /// When the source and destination sizes differ, the source is stretched. K is the WC
        /// blend, passed by value as one 4-byte argument.
        /// </summary>
        [DllImport("msimg32.dll", EntryPoint = "AlphaBlend", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool A(IntPtr A, int B, int C, int D, int E, IntPtr F, int G, int H, int I, int J, WC K);

        /// <summary>
        /// K is the source color that is treated as transparent and skipped. As with AlphaBlend,
        /// differing sizes stretch the source.
        /// </summary>
        [DllImport("msimg32.dll", EntryPoint = "TransparentBlt", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool E(IntPtr A, int B, int C, int D, int E, IntPtr F, int G, int H, int I, int J, int K);

        /// <summary>
        /// Draws image B of list A into DC C at D, E, with F as the draw flags. The Ex form also
        /// takes a size and background and foreground colors.
        /// </summary>
        [DllImport("comctl32.dll", EntryPoint = "ImageList_Draw", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool O(IntPtr A, int B, IntPtr C, int D, int E, int F);

        [DllImport("comctl32.dll", EntryPoint = "ImageList_DrawEx", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool B(IntPtr A, int B, IntPtr C, int D, int E, int F, int G, int H, uint I, int J);

        [DllImport("comctl32.dll", EntryPoint = "ImageList_GetIconSize", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern bool Y(IntPtr A, ref int B, ref int C);

        /// <summary>
        /// Returns the list's previous background color, which allows it to be restored later.
        /// </summary>
        [DllImport("comctl32.dll", EntryPoint = "ImageList_SetBkColor", ExactSpelling = true)]
        [SuppressUnmanagedCodeSecurity]
        public static extern int S(IntPtr A, int B);

        [DllImport("uxtheme.dll", EntryPoint = "IsAppThemed", ExactSpelling = true)]
        public static extern bool P();

        /// <summary>
        /// N passes both names as UTF-16 strings. O takes raw pointers, so callers can pass
        /// IntPtr.Zero for either one.
        /// </summary>
        [DllImport("uxtheme.dll", EntryPoint = "SetWindowTheme", CharSet = CharSet.Unicode)]
        public static extern int N(IntPtr A, string B, string C);

        [DllImport("uxtheme.dll", EntryPoint = "SetWindowTheme")]
        public static extern int O(IntPtr A, IntPtr B, IntPtr C);

        /// <summary>
        /// D is the byte size of the BD argument, which is 8.
        /// </summary>
        [DllImport("uxtheme.dll", EntryPoint = "SetWindowThemeAttribute")]
        public static extern int A(IntPtr A, int B, ref BD C, int D);

        /// <summary>
        /// Returns a theme handle, or IntPtr.Zero when no theme data matches. Close each handle it
        /// returns with zj.
        /// </summary>
        [DllImport("uxtheme.dll", EntryPoint = "OpenThemeData")]
        public static extern IntPtr H(IntPtr A, [MarshalAs(UnmanagedType.LPWStr)] string B);

        [DllImport("uxtheme.dll", EntryPoint = "SetThemeAppProperties")]
        public static extern void ym(uint A);

        [DllImport("uxtheme.dll", EntryPoint = "CloseThemeData")]
        public static extern IntPtr zj(IntPtr A);

        /// <summary>
        /// dwmapi.dll is absent before Windows Vista, so any of these calls throws
        /// DllNotFoundException there. Their int results are HRESULTs: 0 means success, and a
        /// failure reads as a negative number.
        /// </summary>
        [DllImport("dwmapi.dll", EntryPoint = "DwmEnableComposition", ExactSpelling = true)]
        public static extern int yn(uint A);

        /// <summary>
        /// Returns nonzero when the desktop window manager handled the message, with its result in
        /// E. Only then should the caller skip its own processing of that message.
        /// </summary>
        [DllImport("dwmapi.dll", EntryPoint = "DwmDefWindowProc", ExactSpelling = true)]
        public static extern int A(IntPtr A, int B, IntPtr C, IntPtr D, ref IntPtr E);

        [DllImport("dwmapi.dll", EntryPoint = "DwmEnableBlurBehindWindow", ExactSpelling = true)]
        public static extern int A(IntPtr A, ref AD B);

        [DllImport("dwmapi.dll", EntryPoint = "DwmExtendFrameIntoClientArea", ExactSpelling = true)]
        public static extern int A(IntPtr A, ref ZB B);

        [DllImport("dwmapi.dll", EntryPoint = "DwmGetColorizationColor", ExactSpelling = true)]
        public static extern int A(out uint A, out bool B);

        /// <summary>
        /// D is the byte size of C, which is 4 for both overloads, because a bool passed by ref
        /// marshals as a 4-byte BOOL.
        /// </summary>
        [DllImport("dwmapi.dll", EntryPoint = "DwmGetWindowAttribute", ExactSpelling = true)]
        public static extern int A(IntPtr A, uint B, ref bool C, uint D);

        [DllImport("dwmapi.dll", EntryPoint = "DwmGetWindowAttribute", ExactSpelling = true)]
        public static extern int A(IntPtr A, uint B, ref int C, uint D);

        /// <summary>
        /// A is set only when the call succeeds, so check the returned HRESULT before trusting it.
        /// </summary>
        [DllImport("dwmapi.dll", EntryPoint = "DwmIsCompositionEnabled", ExactSpelling = true)]
        public static extern int A(out bool A);

        [DllImport("dwmapi.dll", EntryPoint = "DwmSetWindowAttribute", ExactSpelling = true)]
        public static extern IntPtr zk(IntPtr A, uint B, ref int C, uint D);

        // Readable names of the same calls (UnsafeNativeMethods), as the readable skins use them.
        public struct PAINTSTRUCT
        {
            /// <summary>
            /// Internal, so only this assembly sees the raw KC. Other code reaches the paint area
            /// through rcPaint.
            /// </summary>
            internal KC native;

            /// <summary>
            /// Returns a copy of the repaint rectangle, since WB is a struct. Changing the copy
            /// does not alter native.
            /// </summary>
            public WB rcPaint => this.native.fr;
        }

        public static IntPtr BeginPaint(IntPtr hWnd, out PAINTSTRUCT paint)
        {
            // paint starts as a zeroed value, and native is then filled in place by the import.
            // The DC the import returns is the same one it also writes into native.
            paint = new PAINTSTRUCT();
            return A(hWnd, out paint.native);
        }

        /// <summary>
        /// Passing native by ref gives EndPaint exactly the block that BeginPaint filled, so the
        /// same PAINTSTRUCT variable must be used for both calls.
        /// </summary>
        public static bool EndPaint(IntPtr hWnd, ref PAINTSTRUCT paint) => yq(hWnd, ref paint.native);
        /// <summary>
        /// The forwarders below only rename. Each passes its arguments unchanged to the short-named
        /// import of the same entry point, so the ownership and pairing rules above apply to them
        /// as well.
        /// </summary>
        public static IntPtr GetWindowDC(IntPtr hWnd) => E(hWnd);
        public static int ReleaseDC(IntPtr hWnd, IntPtr hdc) => F(hWnd, hdc);
        public static IntPtr GetAncestor(IntPtr hWnd, uint flags) => E(hWnd, flags);
        public static bool IsWindowVisible(IntPtr hWnd) => zb(hWnd);
        public static bool PostMessage(IntPtr hWnd, uint message, IntPtr wParam, IntPtr lParam) => C(hWnd, message, wParam, lParam);
        /// <summary>
        /// lParam is reinterpreted as int without an overflow check: 4294967295 arrives as -1, and
        /// 2147483648 as int.MinValue.
        /// </summary>
        public static int SendMessage(IntPtr hWnd, uint message, int wParam, uint lParam) => A(hWnd, message, wParam, unchecked((int)lParam));
        public static IntPtr SendMessage(IntPtr hWnd, uint message, int wParam, IntPtr lParam) => B(hWnd, message, wParam, lParam);
        /// <summary>
        /// The id the caller passes in is the one KillTimer must receive later, together with the
        /// same window.
        /// </summary>
        public static UIntPtr SetTimer(IntPtr hWnd, UIntPtr id, int interval, IntPtr callback) => G(hWnd, id, interval, callback);
        public static bool KillTimer(IntPtr hWnd, UIntPtr id) => A(hWnd, id);
        public static IntPtr SetCapture(IntPtr hWnd) => H(hWnd);
        public static bool ReleaseCapture() => F();
        public static int SetTextColor(IntPtr hdc, int color) => Q(hdc, color);
        public static int SetBkColor(IntPtr hdc, int color) => P(hdc, color);
        /// <summary>
        /// The last argument is the source color to leave out. The source rectangle is stretched to
        /// the destination size when the two differ.
        /// </summary>
        public static bool TransparentBlt(IntPtr hdc, int x, int y, int width, int height, IntPtr source, int sourceX, int sourceY, int sourceWidth, int sourceHeight, int transparent) => E(hdc, x, y, width, height, source, sourceX, sourceY, sourceWidth, sourceHeight, transparent);
    }
}
