/*
 * Pairs a product number with a product name in public fields.
 */
namespace SharkUnits
{
   public class ProductEntry
   {
      public ProductEntry(int pNr, string pName)
      {
         ProdNr = pNr;
         ProdName = pName;
      }
      public int ProdNr;
      public string ProdName;
   }
}
