// STAND-IN for the maker's licence client (BRIDAVEX.Base.Licensing.LicenseClient). The licence
// service can't be had here, so this client always refuses: it knows no licence, no catalogue and
// no product, and never checks a seat out. Compiled into BRIDAVEX.Base.
using System;

namespace BRIDAVEX.Base.Licensing
{
   public class LicenseClient
   {
      /// <summary>The licensed catalogues: none.</summary>
      public string[] CatLicInfo(bool refresh) { return new string[0]; }

      /// <summary>Checking out a seat is always refused.</summary>
      public bool CheckOut(string appName) { return false; }

      public void ReleaseLicense() { }

      /// <summary>The product's install folder as the licence service reports it: none.</summary>
      public string SMAPFolder { get { return ""; } }

      public LIC_PRODUCTS[] GetAllAvailableProducts(bool refresh) { return new LIC_PRODUCTS[0]; }
   }
}
