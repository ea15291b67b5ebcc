/*
 * Grants a license for a type and records its progress in a flag field. A rejects a null key, or
 * one for which YP.A gives 0. It then marks the attempt, asks QF.A for the license, and marks the
 * state again if that license also passes the second QF.A check. b_ exposes the raw flags.
 */
using A;
using System;
using System.ComponentModel;
using System.Diagnostics;

namespace A
{
	internal sealed class X
	{
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static W licenseState;

		static X() {
			licenseState = W.B;
		}

		[DebuggerHidden]
		internal static License A(Type type, Object instance, bool allowExceptions, string licenseKey, int options)
		{
			if ((licenseKey == null) || (YP.A(licenseKey) == 0))
			{
				throw DR.A(type, instance, NO.A(0x4fe));
			}
			licenseState |= W.C;
			License license = QF.A(false, type, instance, allowExceptions, licenseKey, options);
			if (CR.A(license) != null)
			{
				if (QF.A(license, type))
				{
					licenseState |= W.D;
				}
			}
			return license;
		}

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		internal static uint b_ {
			get { return (uint)(W)licenseState; }
		}

		[Flags]
		internal enum W
		{
			A = 0,
			B = 0x14ff,
			C = 0x42d3,
			D = 0x77ff
		}
	}
}
