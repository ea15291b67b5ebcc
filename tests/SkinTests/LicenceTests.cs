using System;
using System.ComponentModel;
using A;
using TelsaNex.AquaSkin;
using TelsaNex.AquaSkin.Licensing;
using Xunit;

namespace SkinTests
{
    /// <summary>
    /// The licence check (X.A): it stays in force and refuses every key, and the component's start
    /// goes no further than it.
    /// </summary>
    public class LicenceTests
    {
        [Theory]
        [InlineData(null)]
        [InlineData("")]
        public void AMissingKeyIsAnError(string key)
        {
            Assert.Throws<LicenseException>(() => X.A(typeof(X), null, false, key, 0));
        }

        [Fact]
        public void AnyKeyIsRefusedWithTheFallbackLicence()
        {
            License license = X.A(typeof(X), null, false, "VGhpcyBpcyBub3QgYSBrZXk=", 0);
            Assert.IsNotType<AquaSkin.Licensing.ProductLicense>(license);
            Assert.Equal(string.Empty, license.LicenseKey);
            Assert.False(QF.A(license, typeof(X)));
        }

        [Fact]
        public void TheComponentStartsNoSkinWithoutAValidLicence()
        {
            // Past the check, loading this missing skin file or hooking the windows would throw.
            using (AquaSkinComponent component = new AquaSkinComponent("no-such-skin.vssf"))
            {
                Assert.Throws<LicenseException>(() => component.Start());
                component.License = new AquaSkinLicense("VGhpcyBpcyBub3QgYSBrZXk=");
                Assert.False(component.Start());
            }
        }
    }
}
