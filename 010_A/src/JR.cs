using System.ComponentModel;

namespace A
{
    /// <summary>
    /// The licence handed back when a key is refused (QF.CheckKey): it is not an RF, so none of
    /// the licence tests (QF.A, QF.B, QF.C) passes for it, and it holds no key.
    /// </summary>
    internal static class JR
    {
        internal static License A()
        {
            return new Refused();
        }

        private sealed class Refused : License
        {
            public override string LicenseKey => string.Empty;

            public override void Dispose()
            {
            }
        }
    }
}
