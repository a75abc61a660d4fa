// Stand-in (CAD host): units of a document. Values are kept in database units (metres, radians);
// FormatUnit/ParseUnit convert to and from the document's units (default millimetres and degrees).
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;

    public partial class UnitsOfMeasure : SEF.UnitsOfMeasure
    {
        /// <summary>Length readouts (codes of UnitOfMeasureLengthReadoutConstants): metres per unit and the text shown.</summary>
        private static readonly Dictionary<int, (double Factor, string Text)> Lengths = new Dictionary<int, (double, string)>
        {
            [0] = (0.0254, "in"), [2] = (0.0254, "in"), [1] = (0.3048, "ft"), [3] = (0.3048, "ft"),
            [6] = (0.9144, "yd"), [7] = (1609.344, "mi"), [8] = (0.00254, "tenth"), [9] = (0.000254, "hundredth"),
            [10] = (0.0000254, "mil"), [11] = (5.0292, "rd"), [12] = (5.0292, "pole"), [13] = (20.1168, "ch"),
            [14] = (201.168, "fur"), [15] = (1.0, "m"), [16] = (0.01, "cm"), [17] = (0.001, "mm"),
            [18] = (1000.0, "km"), [19] = (1e-9, "nm"),
        };

        /// <summary>Angle readouts (codes of UnitOfMeasureAngleReadoutConstants): radians per unit and the text shown.</summary>
        private static readonly Dictionary<int, (double Factor, string Text)> Angles = new Dictionary<int, (double, string)>
        {
            [0] = (1.0, "rad"), [1] = (Math.PI / 180, "°"), [6] = (Math.PI / 180, "°"), [2] = (Math.PI / 10800, "'"),
            [7] = (Math.PI / 10800, "'"), [3] = (Math.PI / 648000, "\""), [8] = (Math.PI / 648000, "\""),
            [4] = (Math.PI / 200, "grad"),
        };

        private readonly List<UnitOfMeasure> list = new List<UnitOfMeasure>
        {
            new UnitOfMeasure((int)SEF.UnitTypeConstants.igUnitDistance, 17),
            new UnitOfMeasure((int)SEF.UnitTypeConstants.igUnitAngle, 1),
        };

        public int Count => list.Count;

        public object Item(object Index) => Collection.Get(list, Index, u => u.Type.ToString(CultureInfo.InvariantCulture));


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => list.GetEnumerator();

        public UnitOfMeasure Of(int unitType) => list.FirstOrDefault(u => u.Type == unitType);

        /// <summary>The database value as text in the document's unit for that kind, with <paramref name="PrecisionConstant"/> decimals.</summary>
        public object FormatUnit(int UnitType, double Value, object PrecisionConstant = null)
        {
            var unit = Of(UnitType);
            int decimals = PrecisionConstant == null || PrecisionConstant is System.Reflection.Missing
                ? unit?.Precision ?? 2
                : Convert.ToInt32(PrecisionConstant, CultureInfo.InvariantCulture);
            var (factor, text) = Readout(UnitType, unit);
            string number = (Value / factor).ToString("F" + decimals, CultureInfo.CurrentCulture);
            return text == null ? number : number + " " + text;
        }

        /// <summary>Text (a number in the document's unit, or a number with a unit text of that kind) as the database value.</summary>
        public object ParseUnit(int UnitType, string Text)
        {
            var unit = Of(UnitType);
            var (factor, _) = Readout(UnitType, unit);
            string number = (Text ?? "").Trim();
            var table = UnitType == (int)SEF.UnitTypeConstants.igUnitDistance ? Lengths
                : UnitType == (int)SEF.UnitTypeConstants.igUnitAngle ? Angles : null;
            if (table != null)
            {
                foreach (var pair in table.Values.OrderByDescending(p => p.Text.Length))
                {
                    if (number.EndsWith(pair.Text, StringComparison.OrdinalIgnoreCase))
                    {
                        number = number.Substring(0, number.Length - pair.Text.Length).Trim();
                        factor = pair.Factor;
                        break;
                    }
                }
            }
            if (!double.TryParse(number, NumberStyles.Float, CultureInfo.CurrentCulture, out double value)
                && !double.TryParse(number, NumberStyles.Float, CultureInfo.InvariantCulture, out value))
            {
                throw new FormatException("\"" + Text + "\" is no value of unit type " + UnitType + ".");
            }
            return value * factor;
        }

        private static (double Factor, string Text) Readout(int unitType, UnitOfMeasure unit)
        {
            if (unit != null && unitType == (int)SEF.UnitTypeConstants.igUnitDistance && Lengths.TryGetValue(unit.Units, out var l)) return l;
            if (unit != null && unitType == (int)SEF.UnitTypeConstants.igUnitAngle && Angles.TryGetValue(unit.Units, out var a)) return a;
            return (1.0, null);
        }
    }

    public partial class UnitOfMeasure : SEF.UnitOfMeasure
    {
        public UnitOfMeasure(int type, int units)
        {
            Type = type;
            Units = units;
        }

        public int Type { get; }

        /// <summary>The readout code (UnitOfMeasureLengthReadoutConstants or ...AngleReadoutConstants).</summary>
        public int Units { get; set; }

        /// <summary>Decimals shown when FormatUnit is given none.</summary>
        public int Precision { get; set; } = 2;
    }
}
