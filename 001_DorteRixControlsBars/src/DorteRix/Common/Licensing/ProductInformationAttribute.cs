/*
 * Class-level attribute that holds a product code and a release date as strings; both are set only
 * through the constructor and are read-only.
 */
using System;

namespace DorteRix.Common.Licensing {
  [AttributeUsage(AttributeTargets.Class)]
  internal class ProductInformationAttribute : Attribute {
    private string pProductCode;

    public string ProductCode {
      get {
        return pProductCode;
      }
    }

    private string pReleaseDate;

    public string ReleaseDate {
      get {
        return pReleaseDate;
      }
    }

    public ProductInformationAttribute(string productCode, string releaseDate) {
      pProductCode = productCode;
      pReleaseDate = releaseDate;
    }
  }
}
