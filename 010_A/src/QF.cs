/*
 * Checks component licences either from a supplied key string or from a registry key under
 * HKEY_CURRENT_USER. A(bool, …) picks CheckKey or CheckRegistry. The one-argument predicates A, B
 * and C return an RF flag for any object, or false when the object is not an RF. A(string) opens
 * the path and, when it is missing, creates it and seeds the trial value, so callers may receive a
 * new key. Every opened key is released in a finally block through AP.A.
 */
using Microsoft.Win32;
using System;
using System.ComponentModel;
using System.Diagnostics;

namespace A
{
	internal sealed class QF
	{
		/// <summary>
		/// Registry value names, resolved once from NO.A when the type loads.
		/// </summary>
		private static readonly string trialValueName = NO.A(2712);

		private static readonly string licenseValueName = NO.A(2721);

		public QF()
		{
		}

		/// <summary>
		/// The key argument is the licence string for CheckKey or the registry path for
		/// CheckRegistry.
		/// </summary>
		[DebuggerHidden]
		internal static System.ComponentModel.License A(bool useRegistry, System.Type type, object instance, bool allowUI, string key, int productCode)
		{
			System.ComponentModel.License result = null;
			if (!useRegistry)
			{
				result = QF.CheckKey(type, instance, allowUI, key, productCode);
			}
			else
			{
				result = QF.CheckRegistry(type, instance, allowUI, key, productCode);
			}
			return result;
		}

		[DebuggerHidden]
		internal static bool A(object license)
		{
			RF rF = license as RF;
			return rF != null && rF.C();
		}

		[DebuggerHidden]
		internal static bool B(object license)
		{
			RF rF = license as RF;
			return rF != null && rF.A();
		}

		[DebuggerHidden]
		internal static bool C(object license)
		{
			RF rF = license as RF;
			return rF != null && rF.D();
		}

		[DebuggerHidden]
		internal static bool A(object license, System.Type type)
		{
			RF rF = license as RF;
			return rF != null && rF.A(type);
		}

		/// <summary>
		/// Checks without any UI. It returns true only when the licence value, or a trial value
		/// passing VP.A, gives an RF that matches the type with D() false. HR.A runs on any RF
		/// built, and the key is closed even on an early return.
		/// </summary>
		[DebuggerHidden]
		internal static bool A(System.Type type, string registryPath, int productCode)
		{
			Microsoft.Win32.RegistryKey registryKey = QF.A(registryPath);
			try
			{
				RF license = null;
				try
				{
					if (registryKey != null)
					{
						if (IR.A(registryKey, QF.licenseValueName) != null)
						{
							license = new RF((string)IR.A(registryKey, QF.licenseValueName), productCode);
						}
						else if (IR.A(registryKey, QF.trialValueName) != null)
						{
							string text = (string)IR.A(registryKey, QF.trialValueName);
							if (VP.A(text, NO.A(1501)))
							{
								license = new RF((string)IR.A(registryKey, QF.trialValueName), productCode);
							}
						}
						if (license != null && license.A(type) && !license.D())
						{
							return true;
						}
					}
				}
				finally
				{
					if (license != null)
					{
						HR.A(license);
					}
				}
			}
			finally
			{
				if (registryKey != null)
				{
					AP.A(registryKey);
				}
			}
			return false;
		}

		[DebuggerHidden]
		private static System.ComponentModel.License CheckKey(System.Type type, object instance, bool allowUI, string key, int productCode)
		{
			// Three failures show a message, only when allowUI is set: a null key, a type
			// mismatch, or D() true; each ends in JR.A().
			if (key != null)
			{
				RF license = new RF(key, productCode);
				if (license.A(type))
				{
					if (!license.D())
					{
						// When A() holds, an even NR.A value of the current time shows a message
						// and returns at once, before the C() check. With a value of 6, only that
						// first message appears; C() alone at 6 would show its own message.
						if (license.A() && allowUI)
						{
							System.DateTime now = OR.A();
							if (NR.A(ref now) % 2 == 0)
							{
								MR.A(JP.A(NO.A(1516), LR.A(type)), NO.A(593));
								return license;
							}
						}
						if (license.C() && allowUI)
						{
							System.DateTime today = OR.A();
							if (NR.A(ref today) % 3 == 0)
							{
								MR.A(JP.A(NO.A(1643), LR.A(type)), NO.A(593));
							}
						}
						return license;
					}
					if (allowUI)
					{
						KR.A(JP.A(NO.A(1768), LR.A(type)));
					}
				}
				else if (allowUI)
				{
					KR.A(JP.A(NO.A(1978), LR.A(type)));
				}
			}
			else if (allowUI)
			{
				KR.A(JP.A(NO.A(2156), LR.A(type)));
			}
			return JR.A();
		}

		[DebuggerHidden]
		private static System.ComponentModel.License CheckRegistry(System.Type type, object instance, bool allowUI, string registryPath, int productCode)
		{
			Microsoft.Win32.RegistryKey registryKey = QF.A(registryPath);
			System.ComponentModel.License result;
			try
			{
				RF license = null;
				if (registryKey == null)
				{
					if (allowUI)
					{
						KR.A(JP.A(NO.A(2522), LR.A(type)));
					}
				}
				else
				{
					if (IR.A(registryKey, QF.licenseValueName) != null)
					{
						license = new RF((string)IR.A(registryKey, QF.licenseValueName), productCode);
					}
					else if (IR.A(registryKey, QF.trialValueName) != null)
					{
						string text = (string)IR.A(registryKey, QF.trialValueName);
						// When DP.A matches the trial value against NO.A(1501), a new RF for the
						// type is written back first. The value is then read again, so the
						// returned RF reflects what is stored.
						if (DP.A(text, NO.A(1501)))
						{
							license = new RF(type, productCode);
							PR.A(registryKey, QF.trialValueName, CR.A(license));
						}
						license = new RF((string)IR.A(registryKey, QF.trialValueName), productCode);
					}
					if (license != null)
					{
						if (!license.A(type) && allowUI != false)
						{
							KR.A(JP.A(NO.A(1978), LR.A(type)));
						}
						else if ((license.C() || license.A()) && license.D())
						{
							if (allowUI)
							{
								KR.A(JP.A(NO.A(1768), LR.A(type)));
							}
						}
					}
					else if (allowUI)
					{
						KR.A(JP.A(NO.A(2340), LR.A(type)));
					}
				}
				result = license;
			}
			finally
			{
				if (registryKey != null)
				{
					AP.A(registryKey);
				}
			}
			return result;
		}

		[DebuggerHidden]
		internal static System.ComponentModel.License zm(System.Type type, string registryPath, int productCode)
		{
			RF license = new RF(type, productCode);
			Microsoft.Win32.RegistryKey registryKey = QF.A(registryPath);
			try
			{
				if (registryKey != null)
				{
					RR.A(registryKey, QF.licenseValueName, false);
					PR.A(registryKey, QF.trialValueName, CR.A(license));
					QR.A(registryKey);
				}
			}
			finally
			{
				if (registryKey != null)
				{
					AP.A(registryKey);
				}
			}
			return license;
		}

		[DebuggerHidden]
		internal static Microsoft.Win32.RegistryKey A(string registryPath)
		{
			Microsoft.Win32.RegistryKey registryKey = null;
			registryKey = TR.A(Microsoft.Win32.Registry.CurrentUser, registryPath, true);
			if (registryKey == null)
			{
				registryKey = SR.A(Microsoft.Win32.Registry.CurrentUser, registryPath);
				PR.A(registryKey, QF.trialValueName, NO.A(1501));
			}
			return registryKey;
		}
	}
}
