// Stand-in for the float licence client (GardeFen Gen3 licensing): no licence file, no licence
// server, no product. Every check answers "not licensed" with an error code saying why; nothing
// (setting, environment variable, file or date) makes it answer otherwise.
namespace GardeFen.FloatLicense
{
    using System;
    using System.Collections.Generic;

    /// <summary>A licensed product and its modules, as the licence file would list them.</summary>
    public class ProductInfo
    {
        public string Name { get; set; }
        public Dictionary<string, DateTime> Modules { get; } = new Dictionary<string, DateTime>();
    }

    public class FloatLicenseChecker
    {
        public enum E_LIC_ERRCODE
        {
            None = 0,
            LicenseFileNotFound,
            ModuleNotLicensed,
            NoLicenseInPool,
            NotFloating
        }

        private const string NoLicense = "No licence file is installed on this machine, and no licence server is reachable.";

        public E_LIC_ERRCODE LastErrorCode { get; private set; }

        public string LastErrorMessage { get; private set; } = string.Empty;

        private bool Refuse(E_LIC_ERRCODE code, string message)
        {
            LastErrorCode = code;
            LastErrorMessage = message;
            return false;
        }

        public bool AnalyzeLicenseFile() => Refuse(E_LIC_ERRCODE.LicenseFileNotFound, NoLicense);

        public bool CheckLicenseFile() => Refuse(E_LIC_ERRCODE.LicenseFileNotFound, NoLicense);

        public List<ProductInfo> GetProductCache() => new List<ProductInfo>();

        public ProductInfo GetActiveProductInfo() => null;

        public void SetMainModuleName(string moduleName, string version, DateTime date)
        {
        }

        public bool IsProductModuleLicensed(string moduleName) => Refuse(E_LIC_ERRCODE.ModuleNotLicensed, "Module " + moduleName + " is not licensed.");

        public bool IsLicensedAsFloating() => false;

        public bool BorrowLicenseFromPool() => Refuse(E_LIC_ERRCODE.NoLicenseInPool, "No licence is free in the pool.");

        public bool ReleaseLicenseToPool() => Refuse(E_LIC_ERRCODE.NotFloating, "No licence was borrowed.");
    }
}
