/*
 * Sets up a native hook once per process and routes flag changes and window calls through CD. E
 * runs J.A with ssapihook.dll only while hookInstalled is false, then resets the calling thread's
 * flag set and passes the requested flags to CD.A. Many of the other wrappers forward to CD only
 * while hookInstalled is true, and U falls back to CD.K otherwise. ss is per thread, so flags
 * changed by Z or AB on one thread are not seen by another. K looks up a window through L once,
 * caches the handle and then sends to it.
 */
namespace A
{
	using System;
	using System.Globalization;
	using System.Reflection;
	using System.Threading;
	using System.Windows.Forms;
	internal sealed class MI
	{
		/// <summary>
		/// Guards the one-time hook setup and the lazy lookup of broadcastWindow.
		/// </summary>
		private static readonly Object objLock;

		private static IntPtr broadcastWindow;
		private static bool hookInstalled;
		[ThreadStatic]
		private static AI ss;
		static MI()
		{
			objLock = new Object();
		}
		public MI(){}
		internal static bool E(AI ap, string location)
		{
			Monitor.Enter(objLock);
			try
			{
				if(!hookInstalled)
				{
					// hookInstalled is set only after J.A returns, so an exception here leaves it
					// false and the next call to E tries again.
					global::A.J.A("ssapihook.dll", location);
					hookInstalled = true;
				}
			}
			finally { Monitor.Exit(objLock); }
			ss = AI.A;
			// When VH.AB is true the AI.I bit is removed before the flags reach CD.A.
			if(VH.AB) ap = ap & ~AI.I;
			return CD.A((int)ap);
		}
		internal static bool F()
		{
			bool ret;
			lock(objLock)
			{
				// F does not reset hookInstalled, so later calls still see the hook as installed.
				if(hookInstalled)
				{
					ss = AI.A;
					CD.A();
				}
				ret = hookInstalled;
			}
			return ret;
		}
		internal static bool G(BI ap)
		{
			return CD.A(ap);
		}

		internal static bool H()
		{
			return CD.B();
		}
		internal static bool I(ref LI ap)
		{
			return CD.A(ref ap);
		}
		internal static void J()
		{
			ss = AI.A;
			CD.C();
		}
		internal static void K(uint ap)
		{
			// Double-checked: the unlocked test skips the lock once a handle is cached, and the
			// second test inside the lock stops two threads from both running L. If L returns
			// zero, the next call tries again.
			if (broadcastWindow == IntPtr.Zero)
			{
				Monitor.Enter(objLock);
				try
				{
					if(broadcastWindow == IntPtr.Zero)
						broadcastWindow = L();
				}
				finally
				{
					Monitor.Exit(objLock);
				}
			}
			if(broadcastWindow != IntPtr.Zero)
				CD.C(broadcastWindow, ap, IntPtr.Zero, IntPtr.Zero);
		}
		internal static IntPtr L()
		{
			IntPtr l = IntPtr.Zero;
			// Up to eight lookups are made; the first nonzero handle ends the loop, and zero is
			// returned if every try fails.
			for (int i = 0; i < 8; i ++)
			{
				string content;
				if (Assembly.GetAssembly(typeof(Form)).ImageRuntimeVersion.StartsWith("v2", StringComparison.OrdinalIgnoreCase))
				{
					content = String.Format(CultureInfo.InvariantCulture, ".NET-BroadcastEventWindow.{0}.{1}.{2}", "2.0.0.0", Convert.ToString(AppDomain.CurrentDomain.GetHashCode(), 16), 0);
				}
				else
				{
					content = String.Format(CultureInfo.InvariantCulture, ".NET-BroadcastEventWindow.{0}.{1}.{2}", "4.0.0.0", Convert.ToString(AppDomain.CurrentDomain.GetHashCode(), 16), 0);
				}
				l = CD.D(IntPtr.Zero, IntPtr.Zero, content, IntPtr.Zero);
				if (l != IntPtr.Zero)
					break;
			}
			return l;
		}
		internal static void M(int[] ap)
		{
			CD.A(ap);
		}
		internal static void N(int ap, int aq)
		{
			CD.D(ap, aq);
		}		
		internal static bool O
		{
			get
			{
				return hookInstalled;
			}
		}
		internal static AI P
		{
			get
			{
				return ss;
			}
		}
		internal static void Q(bool ap)
		{
			if(hookInstalled)
				CD.A(ap);
		}
		internal static void R(IntPtr ap, bool aq)
		{
			if(hookInstalled)
				CD.yo(ap, aq);
		}
		internal static void S(IntPtr ap, int aq, bool ar)
		{
			if(hookInstalled)
				CD.A(ap, aq, ar);
		}
		internal static void T(IntPtr ap, int aq, bool ar)
		{
			if(hookInstalled)
				CD.B(ap, aq, ar);
		}
		internal static int U(int ap)
		{
			if(hookInstalled)
				return CD.yj(ap);
			return CD.K(ap);
		}
		internal static void V(K ap)
		{
			if(ap.NJ && hookInstalled)
				CD.A(ap.OJ, true);
		}
		internal static void W(K ap)
		{
			if(ap.NJ && hookInstalled)
				CD.A(ap.OJ, false);
		}
		internal static void X(K ap)
		{
			if(ap.NJ && hookInstalled)
				CD.B(ap.OJ, true);
		}
		internal static void Y(K ap)
		{
			if(ap.NJ && hookInstalled)
				CD.B(ap.OJ, false);
		}
		/// <summary>
		/// Sets the ap bits in this thread's flags when aq is true and clears them when it is
		/// false, passes the new set to CD.B if hooked, and returns the old set so a caller can
		/// restore it with AB. Example: old 0b0101 with ap 0b0010 and aq true gives 0b0111 and
		/// returns 0b0101.
		/// </summary>
		internal static AI Z(AI ap, bool aq)
		{
			AI ai = ss;
			AI ai2 = ai;
			if(aq) ai2 |= ap;
			else ai2 = ai2 & ~ap;

			ss = ai2;

			if(hookInstalled)
				CD.B((int)ai2);
			return ai;
		}
		internal static void AB(AI ap)
		{
			ss = ap;
			if(hookInstalled)
				CD.B((int)ap);
		}
	}
}
