// AlleVia.Common.Streams: the property classes, value formats and units of the parts' data streams.
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace AlleVia.Common.Streams
{
   public enum PROP_CLASS
   {
      STRING = 0,
      NUMERIC = 1,
      NUMERIC_INTERVAL = 2,
      NUMERIC_VECTOR = 3,
      NUMERIC_MATRIX = 4,
      XREF = 5
   }

   public enum VAL_FORMAT
   {
      STR_FULL = 0,
      STR_CUT = 1,
      NUM = 2
   }

   public enum VAR_TYPE
   {
      Num = 0,
      Str = 1
   }

   public enum STREAM_TYPE
   {
      NONE = 0,
      PART = 1,
      ASSEMBLY = 2,
      DRAWING = 3
   }

   /// <summary>
   /// UnitClassVarType makes TEXT the one class whose values are strings.
   /// </summary>
   public enum UNIT_CLASS
   {
      NONE = 0,
      LENGTH = 1,
      ANGLE = 2,
      MASS = 3,
      PRESSURE = 4,
      TEXT = 5
   }

   /// <summary>
   /// The numbers are explicit, and CustomUnit sits at 99, apart from the run 1 to 10; UnitToString
   /// gives it no text.
   /// </summary>
   public enum UNIT
   {
      None = 0,
      MM = 1,
      CM = 2,
      M = 3,
      INCH = 4,
      DEG = 5,
      RAD = 6,
      KG = 7,
      G = 8,
      BAR = 9,
      PA = 10,
      CustomUnit = 99
   }

   /// <summary>Unit texts and the value type each unit class holds.</summary>
   public static class UnitMan
   {
      /// <summary>
      /// Only TEXT maps to Str; every other class, NONE included, gives Num.
      /// </summary>
      public static VAR_TYPE UnitClassVarType(UNIT_CLASS unitClass)
      {
         return unitClass == UNIT_CLASS.TEXT ? VAR_TYPE.Str : VAR_TYPE.Num;
      }

      /// <summary>
      /// The switch goes on the unit: (LENGTH, INCH) gives "in", while None, CustomUnit and any
      /// value outside the enum give an empty string.
      /// </summary>
      public static string UnitToString(UNIT_CLASS unitClass, UNIT unit)
      {
         switch (unit)
         {
            case UNIT.None: return "";
            case UNIT.MM: return "mm";
            case UNIT.CM: return "cm";
            case UNIT.M: return "m";
            case UNIT.INCH: return "in";
            // The degree sign is a non-ASCII character, so its bytes depend on the encoding of
            // wherever the text is written.
            case UNIT.DEG: return "°";
            case UNIT.RAD: return "rad";
            case UNIT.KG: return "kg";
            case UNIT.G: return "g";
            case UNIT.BAR: return "bar";
            case UNIT.PA: return "Pa";
            default: return "";
         }
      }
   }

   /// <summary>Module functions that the VB callers use without a class name.</summary>
   [StandardModule]
   public static class StreamFunctions
   {
      /// <summary>
      /// Returns exactly what UnitMan.UnitToString returns for the same arguments.
      /// </summary>
      public static string UnitToString(UNIT_CLASS unitClass, UNIT unit) { return UnitMan.UnitToString(unitClass, unit); }
   }
}
