/*
 * Exposes user32's DisableProcessWindowsGhosting to managed code under the name A.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
namespace A
{
	internal sealed class BO
	{
		[DllImport("user32.dll", EntryPoint="DisableProcessWindowsGhosting", ExactSpelling=true)]
		public static extern bool A();
	}
}
