/*
 * Holds constants, P/Invoke bindings and small interop structs; every member is a constant, a
 * static extern method or a nested struct. The bindings reach kernel32 for loading modules and
 * resources, reading private profile sections, the last error and the version; gdi32 for
 * selecting, querying and deleting graphics objects and reading pixels; and user32 for loading
 * bitmaps, images, cursors and icons. Many bindings share the names A, B, C, D or zv and zw and
 * differ only in their parameter lists, so the C# argument types alone decide which native
 * function runs.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;
namespace A {
	internal sealed class XM {
		/// <summary>
		/// Several names share a value (pg, H, U and HB are all 0; ph, I, J, V and IB are all 1),
		/// so code comparing against them cannot tell those names apart.
		/// </summary>
		public const int pf = 12;
		public const int pg = 0;
		public const int ph = 1;
		public const int pi = 2;
		public const int E = 3;
		public const int F = 4;
		public const int G = 5;
		public const int H = 0;
		public const int I = 1;
		public const int J = 1;
		public const int K = 2;
		public const int L = 3;
		public const int M = 4;
		public const int N = 5;
		public const int O = 6;
		public const int P = 7;
		public const int Q = 8;
		public const int R = 9;
		public const int S = 10;
		public const int T = 11;
		public const int U = 0;
		/// <summary>
		/// From V upward the values are single bits (1, 2, 4 up to 128, then 4096 up to 32768), so
		/// they combine with | and test with &amp;; ZM ORs BB into a window style.
		/// </summary>
		public const int V = 1;
		public const int W = 2;
		public const int X = 4;
		public const int Y = 8;
		public const int Z = 16;
		public const int AB = 32;
		public const int BB = 64;
		public const int CB = 128;
		public const int DB = 4096;
		public const int EB = 8192;
		public const int FB = 16384;
		public const int GB = 32768;
		public const int HB = 0;
		public const int IB = 1;
		public const int JB = 2;
		public const int KB = 3;
		public const int LB = 2;
		public const int MB = 8;

		/// <summary>
		/// SetLastError=true lets the runtime keep the native error code of a failed load; a zero
		/// handle means nothing was loaded.
		/// </summary>
		[DllImport("kernel32.dll", CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="LoadLibraryExW", SetLastError=true)]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr A( [MarshalAs(UnmanagedType.LPWStr)]string fileName, System.IntPtr file,uint flags);

		/// <summary>
		/// Shares the name A with the GetStockObject binding: an IntPtr argument selects
		/// FreeLibrary, an int selects GetStockObject.
		/// </summary>
		[DllImport("kernel32.dll", ExactSpelling=true, EntryPoint="FreeLibrary")]
		[SuppressUnmanagedCodeSecurity]
		public static extern bool A(System.IntPtr module);

		/// <summary>
		/// Two FindResourceW overloads: this one takes the type as a string, the next as an IntPtr
		/// so that a numeric resource type can be passed in place of a string pointer.
		/// </summary>
		[DllImport("kernel32.dll", CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="FindResourceW")]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr A(System.IntPtr module, [MarshalAs(UnmanagedType.LPWStr)]string name, [MarshalAs(UnmanagedType.LPWStr)]string type);

		[DllImport("kernel32.dll", CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="FindResourceW")]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr A(System.IntPtr module, [MarshalAs(UnmanagedType.LPWStr)]string name, System.IntPtr type);

		/// <summary>
		/// Takes the module and the handle returned by FindResourceW and gives the resource size in
		/// bytes, 0 on failure.
		/// </summary>
		[DllImport("kernel32.dll", ExactSpelling=true, EntryPoint="SizeofResource")]
		[SuppressUnmanagedCodeSecurity]
		public static extern int A(System.IntPtr module, System.IntPtr resourceInfo);

		/// <summary>
		/// Resource data is reached in order: FindResourceW, then zv on its result, then B on zv's
		/// result.
		/// </summary>
		[DllImport("kernel32.dll", ExactSpelling=true, EntryPoint="LoadResource", SetLastError=true)]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr zv(System.IntPtr module, System.IntPtr resourceInfo);

		[DllImport("kernel32.dll", ExactSpelling=true, EntryPoint="LockResource", SetLastError=true)]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr B(System.IntPtr resourceData);

		[DllImport("kernel32.dll", ExactSpelling=true, EntryPoint="FreeResource")]
		[SuppressUnmanagedCodeSecurity]
		public static extern bool zw(System.IntPtr resourceData);

		/// <summary>
		/// Takes no arguments, which is the only thing that sets it apart from the other A
		/// overloads.
		/// </summary>
		[DllImport("kernel32.dll", ExactSpelling=true, EntryPoint="GetLastError")]
		public static extern uint A();

		/// <summary>
		/// The buffer is marshalled as 16-bit characters and size counts characters, not bytes; the
		/// return is the number of characters copied.
		/// </summary>
		[DllImport("kernel32.dll", CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="GetPrivateProfileSectionW")]
		[SuppressUnmanagedCodeSecurity]
		public static extern int A([MarshalAs(UnmanagedType.LPWStr)]string appName, [MarshalAs(UnmanagedType.LPArray, ArraySubType=UnmanagedType.U2)]char[] returnedString, uint size, [MarshalAs(UnmanagedType.LPWStr)]string fileName);

		[DllImport("kernel32.dll", CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="GetPrivateProfileSectionNamesW")]
		[SuppressUnmanagedCodeSecurity]
		public static extern int A([MarshalAs(UnmanagedType.LPArray, ArraySubType=UnmanagedType.U2)]char[] returnBuffer, uint size, [MarshalAs(UnmanagedType.LPWStr)]string fileName);

		[DllImport("kernel32.dll", ExactSpelling=true, EntryPoint="GetVersion")]
		public static extern uint B();

		/// <summary>
		/// The B overloads are told apart by parameters: two IntPtrs select SelectObject, IntPtr
		/// and int select GetCurrentObject, IntPtr and two ints select GetPixel.
		/// </summary>
		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="SelectObject")]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr B(System.IntPtr hdc, System.IntPtr graphicsObject);

		/// <summary>
		/// The EntryPoint names GetStockObject; the single integer selects which stock object
		/// this binding returns.
		/// </summary>
		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="GetStockObject")]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr A(int index);

		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="GetObjectW")]
		[SuppressUnmanagedCodeSecurity]
		public static extern int C(System.IntPtr graphicsObject, int size, System.IntPtr buffer);

		/// <summary>
		/// Fills a VM in place; the size argument is expected to be the marshalled size of VM.
		/// </summary>
		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="GetObjectW")]
		[SuppressUnmanagedCodeSecurity]
		public static extern int A(System.IntPtr graphicsObject, int size, ref global::A.XM.VM bitmap);

		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="GetCurrentObject")]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr B(System.IntPtr hdc, int objectType);

		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="GetPixel")]
		[SuppressUnmanagedCodeSecurity]
		public static extern int B(System.IntPtr hdc, int x, int y);

		/// <summary>
		/// C with one IntPtr is DeleteObject, C with IntPtr, int, IntPtr is GetObjectW, and C with
		/// two IntPtrs is LoadCursorW.
		/// </summary>
		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="DeleteObject")]
		[SuppressUnmanagedCodeSecurity]
		public static extern bool C(System.IntPtr graphicsObject);

		[DllImport("gdi32.dll", ExactSpelling=true, EntryPoint="DeleteDC")]
		[SuppressUnmanagedCodeSecurity]
		public static extern bool D(System.IntPtr hdc);

		[DllImport("user32.dll", CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="LoadBitmapW", SetLastError=true)]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr A(System.IntPtr instance, [MarshalAs(UnmanagedType.LPWStr)]string name);

		[DllImport("user32.dll", CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="LoadImageW", SetLastError=true)]
		[SuppressUnmanagedCodeSecurity]
		public static extern System.IntPtr B(System.IntPtr instance, [MarshalAs(UnmanagedType.LPWStr)]string name, uint type, int width, int height, uint loadFlags);
        
		/// <summary>
		/// The name is an IntPtr, so only numeric identifiers or pointers to existing strings can
		/// be passed.
		/// </summary>
		[DllImport("user32.dll", ExactSpelling=true, EntryPoint="LoadCursorW")]
		public static extern System.IntPtr C(System.IntPtr instance, System.IntPtr cursorName);
			
		[DllImport("user32.dll", ExactSpelling=true, EntryPoint="LoadIconW")]
		public static extern System.IntPtr D(System.IntPtr instance, System.IntPtr iconName);

		/// <summary>
		/// Edges stored as left, top, right, bottom; C and D give width and height, e.g. SM(10, 20,
		/// 110, 70) gives C 100 and D 50. Nothing keeps right at or above left, so reversed edges
		/// give negative sizes.
		/// </summary>
		public struct SM {
			public int pj;
			public int pk;
			public int pl;
			public int pm;
			
			public SM(int left, int top, int right, int bottom) {
				this.pj=left;
				this.pk=top;
				this.pl=right;
				this.pm=bottom;
			}
			
			public int A {
				get {
					return this.pj;
				}
			}
			
			public int B {
				get {
					return this.pk;
				}
			}
			
			public int C {
				get {
					return this.pl-this.pj;
				}
			}

			public int D {
				get {
					return this.pm-this.pk;
				}
			}
		}
		
		public struct TM {
			public int A;
			public int B;
			
			public TM(int x, int y) {
				this.A=x;
				this.B=y;
			}
		}

		public struct UM {
			public int A;
			public int B;
		}

		/// <summary>
		/// Field order and widths follow GDI's BITMAP: four ints, two ushorts, then a pointer.
		/// GetObjectW fills them by position, so reordering or retyping a field changes what is
		/// read, and the IntPtr makes the size depend on process bitness.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct VM {
			public int A;
			public int B;
			public int C;
			public int D;
			public ushort pn;
			public ushort po;
			public System.IntPtr pp;
		}

		public struct WM {
			public byte A;
			public byte B;
			public byte C;
			public byte D;
		}
	}
}
