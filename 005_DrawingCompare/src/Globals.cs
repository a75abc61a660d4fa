namespace DrawingCompare
{
    /// <summary>
    /// Shared language settings written once when the add-in connects and read later by the
    /// resource resolver; both stay zero until then.
    /// </summary>
    public static class Globals
    {
        private static int _DefaultLangID;
        private static int _DefaultNeutralLangID;

        /// <summary>
        /// Windows LCID of the language configured in Solid Edge, for example 1033, used to build
        /// the hexadecimal resource folder name.
        /// </summary>
        public static int DefaultLangID
        {
            get => _DefaultLangID;
            set => _DefaultLangID = value;
        }

        /// <summary>
        /// DefaultNeutralLangId - contains a neutral language id for the default language id specified in Solid Edge settings.
        /// For example, if default language id is en-US (1033), default neutral language id is en! <br />
        /// If a resource assembly is not found for the default language id, it is looked up for the neutral language id. <br />
        /// </summary>
        public static int DefaultNeutralLangID
        {
            get => _DefaultNeutralLangID;
            set => _DefaultNeutralLangID = value;
        }
    }
}
