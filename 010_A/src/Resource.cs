/*
 * Opens skin resources and supplies shared cursor objects. InitializeSkinResource builds a static
 * root from the skin name, and GetResourceStream joins that root with a file name to open a
 * stream, throwing instead of returning null when the stream cannot be found. OCR_CURSORS creates
 * one V object for each standard Windows system cursor identifier, the values that LoadCursor
 * accepts. Its properties return those same shared objects on every call. T, U, V and W are extra
 * names for the four sizing cursors.
 */
using System.IO;

namespace A
{
	sealed class ResourceManager
	{
		/// <summary>
		/// Null until InitializeSkinResource runs, so that call must come before any
		/// GetResourceStream call.
		/// </summary>
		static string mResourceRoot;

		static object sync = ER.A();

		internal static void InitializeSkinResource(string skin)
		{
			// The root is built from the skin name and "." by WP.A. Each file name is joined onto
			// it later by the same WP.A.
			mResourceRoot = WP.A(skin,".");
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="name">Represents a file.</param>
		internal static Stream GetResourceStream(string name)
		{
			// If FR.A returns null, an exception carrying the requested name is thrown, so callers
			// never receive a null stream.
			Stream stream = FR.A(GR.A(),WP.A(mResourceRoot,name));
			if(stream == null)
				throw CQ.A(JP.A(Res.ResourceManager_m1,name));
			return stream;
		}
	}

	// http://msdn.microsoft.com/library/default.asp?url=/library/en-us/winui/winui/windowsuserinterface/resources/cursors/cursorreference/cursorfunctions/loadcursor.asp
	#region Nested type:  OCR_CURSORS
	sealed class OCR_CURSORS
	{
		/// <summary>
		/// Each V is created once, when the type initializes. The matching property always returns
		/// that same instance.
		/// </summary>
		static V mArrow = new V(32512u);
		static V mIbeam = new V(32513u);
		static V mWait = new V(32514u);
		static V mCross = new V(32515u);
		static V mUpArrow = new V(32516u);
		static V mSizeNWSE = new V(32642u);
		static V mSizeNESW = new V(32643u);
		static V mSizeWE = new V(32644u);
		static V mSizeNS = new V(32645u);
		static V mSizeAll = new V(32646u);
		static V mNo = new V(32648u);
		static V mHand = new V(32649u);
		static V mAppStarting = new V(32650u);
		static V mHelp = new V(32651u);
	   
		public static V Arrow{ get{ return mArrow; } }  
		public static V Ibeam{ get{ return mIbeam; } } 
		public static V Wait{ get{ return mWait; } } 
		public static V Cross{ get{ return mCross; } } 
		public static V UpArrow{ get{ return mUpArrow; } } 
		public static V SizeNWSE{ get{ return mSizeNWSE; } } 
		public static V SizeNESW{ get{ return mSizeNESW; } } 
		public static V SizeWE{ get{ return mSizeWE; } } 
		public static V SizeNS{ get{ return mSizeNS; } } 
		public static V SizeAll{ get{ return mSizeAll; } } 
		public static V No{ get{ return mNo; } } 
		public static V Hand{ get{ return mHand; } } 
		public static V AppStarting{ get{ return mAppStarting; } } 
		public static V Help{ get{ return mHelp; } } 

		// Short names (ID): the sizing cursors of a skinned form frame (TH).
		public static V T => SizeNWSE;
		/// <summary>
		/// Like T, these return the existing sizing cursor objects instead of creating new ones.
		/// </summary>
		public static V U => SizeNESW;
		public static V V => SizeWE;
		public static V W => SizeNS;
		
	}
	#endregion
}
