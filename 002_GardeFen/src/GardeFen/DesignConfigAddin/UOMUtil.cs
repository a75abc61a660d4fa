/*
 * Converts length and angle values between the stored base units (meters, radians) and a chosen
 * display unit. Results headed for display are rounded to 4 decimals, and results headed for
 * storage to 8. The Value_* methods pick the length or angle converter from the E_UType. Any other
 * type is only rounded. Enum members without a case are passed through as if they were the base
 * unit.
 */
using GardeFen.DesignConfigAddin.Models;
using System;

namespace GardeFen.DesignConfigAddin
{
    static class UOMUtil
    {
        /// <summary>
        /// Decimal places kept for values converted toward the stored base unit.
        /// </summary>
        public const int Round_DB_Size_Def = 8;
        /// <summary>
        /// Decimal places kept for values converted toward the display unit.
        /// </summary>
        public const int Round_Unit_Size_Def = 4;

        public static double Value_Database_To_Unit(double dbValue, SolidEdgeUtil.E_UType UType, SE_UOM_Length lUnit, SE_UOM_Angle aUnit)
        {
            switch (UType)
            {
                case SolidEdgeUtil.E_UType.Length:
                    return Length_Database_To_Unit(dbValue, lUnit);
                case SolidEdgeUtil.E_UType.Angle:
                    return Angle_Database_To_Unit(dbValue, aUnit);
            }
            // Non-length, non-angle values are not scaled, only rounded to the display precision.
            return Math.Round(dbValue, Round_Unit_Size_Def);
        }

        public static double Value_Unit_To_Database(double dbValue, SolidEdgeUtil.E_UType UType, SE_UOM_Length lUnit, SE_UOM_Angle aUnit)
        {
            switch (UType)
            {
                case SolidEdgeUtil.E_UType.Length:
                    return Length_Unit_To_Database(dbValue, lUnit);
                case SolidEdgeUtil.E_UType.Angle:
                    return Angle_Unit_To_Database(dbValue, aUnit);
            }
            // Non-length, non-angle values are only rounded to storage precision.
            return Math.Round(dbValue, Round_DB_Size_Def);
        }


        public static double Length_Database_To_Unit(double dbValue, SE_UOM_Length Unit)
        {
            //LENGTH:	Meters
            switch (Unit)
            {
                case SE_UOM_Length.Meters:
                    break;
                case SE_UOM_Length.Centimeters:
                    dbValue *= 100;
                    break;
                case SE_UOM_Length.Millimeters:
                    dbValue *= 1000;
                    break;
                case SE_UOM_Length.Inches:
                    // Factor is inches per meter (1 / 0.0254). For example, 0.0254 m gives
                    // 0.99999999… and rounds to 1.
                    dbValue *= 39.37007874;
                    break;
            }
            // Rounding to 4 places means display values lose anything below 0.0001 of the unit.
            // For example, 0.00001234 m in millimeters gives 0.0123.
            return Math.Round(dbValue, Round_Unit_Size_Def);
        }

        public static double Length_Unit_To_Database(double dbValue, SE_UOM_Length Unit)
        {
            //LENGTH:	Meters
            switch (Unit)
            {
                case SE_UOM_Length.Meters:
                    break;
                case SE_UOM_Length.Centimeters:
                    dbValue /= 100;
                    break;
                case SE_UOM_Length.Millimeters:
                    dbValue /= 1000;
                    break;
                case SE_UOM_Length.Inches:
                    // For example, 1 inch gives 0.0254000000008, which rounds to 0.0254 at 8
                    // places.
                    dbValue /= 39.37007874;
                    break;
            }
            return Math.Round(dbValue, Round_DB_Size_Def);
        }

        public static double Angle_Database_To_Unit(double dbValue, SE_UOM_Angle Unit)
        {
            //ANGLE:	Radiants
            switch (Unit)
            {
                case SE_UOM_Angle.Radiants:
                    break;
                case SE_UOM_Angle.Degrees:
                    // Factor is degrees per radian (180/π). For example, 1 rad gives 57.2958 after
                    // rounding.
                    dbValue *= 57.2957795;
                    break;
            }
            return Math.Round(dbValue, Round_Unit_Size_Def);
        }

        public static double Angle_Unit_To_Database(double dbValue, SE_UOM_Angle Unit)
        {
            //ANGLE:	Radiants
            switch (Unit)
            {
                case SE_UOM_Angle.Radiants:
                    break;
                case SE_UOM_Angle.Degrees:
                    // For example, 90 degrees gives 1.5707963270…, which rounds to 1.57079633.
                    dbValue /= 57.2957795;
                    break;
            }
            return Math.Round(dbValue, Round_DB_Size_Def);
        }



        public static string LengthUOM(SE_UOM_Length Unit)
        {
            // The unit label comes from SystemUtil.GetDescriptionFromEnum applied to the enum
            // value.
            return SystemUtil.GetDescriptionFromEnum(Unit);
        }

        public static string AngleUOM(SE_UOM_Angle Unit)
        {
            return SystemUtil.GetDescriptionFromEnum(Unit);
        }
    }

}
