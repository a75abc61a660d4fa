using GardeFen.Managers;
using Xunit;
using ELicenseType = GardeFen.Managers.AILicenseManager.ELicenseType;

namespace DesignConfigAddinTests
{
    /// <summary>Without the host's licensing library and with the float licence client finding no licence, every tier is refused.</summary>
    public class LicenceTests
    {
        [Fact]
        public void NoTierIsAvailableWithoutALicence()
        {
            Assert.False(AILicenseManager.IsBasicLicenseAvailable());
            foreach (var tier in new[] { ELicenseType.basic, ELicenseType.standard, ELicenseType.advanced })
            {
                Assert.False(AILicenseManager.IsLicenseTokenAvailable(tier));
                Assert.Equal(ELicenseType.unlicensed, AILicenseManager.SetActiveLicenseAutoFallback(tier, out _));
            }
            Assert.True(AILicenseManager.IsGardeFenLicensingAvailable);
            Assert.False(AILicenseManager.IsGardeFenLicensingInitialized);
        }
    }
}
