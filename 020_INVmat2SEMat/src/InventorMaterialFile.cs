/*
 * Holds one material's twelve string properties (name, fill, face style and nine mechanical and
 * thermal values) plus a twelve-slot numeric array that the constructor sets to zero.
 */
using System;

namespace INVmat2SEMat
{
    public class InventorMaterialFile
    {
        public string m_materialName;
        public string m_xhatchFill;
        public string m_swatchColorFaceStyle;
        public string m_exElasticModulus;
        public string m_nuxyPoissonsRatio;
        public string m_gxyShearModulus;
        public string m_alpxThermalExp;
        public string m_densMassDensity;
        public string m_kxThermalConductivity;
        public string m_SpecificHeat;
        public string m_sigxtTensileStrength;
        public string m_sigyldYeildStrength;
        /// <summary>
        /// The constructor's loop bound must match this length of twelve, or it throws
        /// IndexOutOfRangeException or leaves slots unset.
        /// </summary>
        public double[] materialArrayNameValue = new double[12];
        public InventorMaterialFile()
        {
            for (int i = 0; i < 12; i++)
            {
                materialArrayNameValue[i] = Convert.ToDouble(0);

            }
        }


    }
}
