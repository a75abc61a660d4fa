/*
 * Holds three category identifiers in two forms, as Guid values and as braced string constants.
 * The add-in's COM registration writes the string forms as Implemented and Environment Categories
 * registry subkeys.
 */
using System;

namespace DrawingCompare
{
    static public class CategoryIDs
    {
        public static readonly Guid SolidEdgeAddIn =
            new Guid("{26B1D2D1-2B03-11d2-B589-080036E8B802}");
        public static readonly Guid SEApplication =
            new Guid("{26618394-09D6-11d1-BA07-080036230602}");
        public static readonly Guid SEDraft =
            new Guid("{08244193-B78D-11d2-9216-00C04F79BE98}");

        /// <summary>
        /// Each string repeats the Guid field of the matching name above it.
        /// </summary>
        public const string CATID_SolidEdgeAddIn = "{26B1D2D1-2B03-11d2-B589-080036E8B802}";
        public const string CATID_SEApplication = "{26618394-09D6-11d1-BA07-080036230602}";
        public const string CATID_SEDraft = "{08244193-B78D-11d2-9216-00C04F79BE98}";
    }
}
