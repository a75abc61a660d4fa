namespace GardeFen.DesignConfigAddin.Models
{
   using System.ComponentModel;

   /// <summary>
   /// UOM Length supported in bundle component envelope
   /// </summary>
   public enum SE_UOM_Length
   {
      /// <summary>
      /// The Description text is the unit suffix shown for each value.
      /// </summary>
      [Description("mm")]
      Millimeters,
      [Description("cm")]
      Centimeters,
      [Description("m")]
      Meters,
      [Description("in")]
      Inches
   }

   /// <summary>
   /// UOM Angle supported in bundle component envelope
   /// </summary>
   public enum SE_UOM_Angle
   {
      [Description("°")]
      Degrees,
      [Description("rad")]
      Radiants
   }

   /// <summary>
   /// The current Solid Edge theme setting, read from main Application window.
   /// </summary>
   public enum SE_Theme
   {
      /// <summary>
      /// Values are explicit; Unknown is zero, so an unread theme defaults to it.
      /// </summary>
      Unknown = 0,
      Black = 1,
      White = 2,
      LightGray = 3,
      DarkGray = 4,
      Office_2016_White = 5,
      Office_2016_Dark_Gray = 6,
      Office_2016_Black = 7,
   }

}
