/*
 * Four bill-of-materials layouts, each with a fixed integer value.
 */
namespace GardeFen.DesignConfigAddin
{
   using Newtonsoft.Json;

   using GardeFen.DesignConfigAddin.Utils;
   using GardeFen.Managers;

   using System.Xml.Serialization;


   public enum E_BOM_Mode
   {
      BomTree = 0,
      BomList = 1,
      Atomic = 2,
      PartList = 3
   }
}
