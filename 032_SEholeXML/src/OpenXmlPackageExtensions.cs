namespace SEholeXML
{
    using DocumentFormat.OpenXml.Packaging;

    /// <summary>
    /// Close() of Open XML SDK 2.x, which the code calls; 3.x (the version 004 uses too) has only
    /// Dispose, which does the same: saves the parts and closes the package.
    /// </summary>
    static class OpenXmlPackageExtensions
    {
        public static void Close(this OpenXmlPackage package)
        {
            package.Dispose();
        }
    }
}
