using System;
using System.Collections.Generic;

namespace DrawingCompare.Properties
{
    internal partial class Resources
    {
        /// <summary>
        /// Palette of the colour combos: known colour name (Color.FromName) with its shown,
        /// localized name. Green, Blue and White are the defaults the form selects by text.
        /// </summary>
        internal static List<Tuple<string, string>> listColorNames
        {
            get
            {
                return new List<Tuple<string, string>>
                {
                    Tuple.Create("Green", strGreen),
                    Tuple.Create("Blue", strBlue),
                    Tuple.Create("White", strWhite),
                    Tuple.Create("Red", strRed),
                    Tuple.Create("Black", strBlack),
                    Tuple.Create("Yellow", strYellow),
                };
            }
        }
    }
}
