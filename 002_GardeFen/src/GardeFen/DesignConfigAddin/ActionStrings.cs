/*
 * Exposes localized action messages, each looked up by resource key through LanguageManager with
 * an English fallback.
 */
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin
{
    public static class ActionStrings
    {
        public static string Unknown_Refkey => LanguageManager.LNG("actions_unknown_refkey", "Unknown refkey.");
        public static string Unknown_Filesrc => LanguageManager.LNG("actions_unknown_filesource", "Unknown filesrc.");
    }
}
