using System;
using System.Data;
using System.Reflection;
using System.Text;

namespace MeldeNor.HMI.Calibration {
   public class CalibrationRecord {
      public int Id { get; set; }
      public int ToolNumber { get; set; }
      public DateTime Date { get; set; }
      public decimal Requested { get; set; }
      public decimal Measured { get; set; }
      public decimal Displayed { get; set; }
      public decimal KFactorPrevious { get; set; }
      public decimal KFactorNew { get; set; }
      public string Operator { get; set; }
      public string Comment { get; set; }

      /// <summary>
      /// Every public property needs a column with the same name, or the constructor throws. Values
      /// are converted to the property type (the engine's table holds Id as Int64); DBNull in a
      /// number or date column throws.
      /// </summary>
      public CalibrationRecord(DataRow dataRow) {
         foreach (PropertyInfo property in GetType().GetProperties()) {
            string propertyName = property.Name;
            if (dataRow.Table.Columns.Contains(propertyName)) {
               property.SetValue(this, Convert.ChangeType(dataRow[propertyName], property.PropertyType));
            } else {
               throw new System.Data.InvalidConstraintException($"There is no table field named {propertyName} in the FluidCalibration table.");
            }
         }
      }

      /// <summary>
      /// Produces "Name=value" pairs joined by commas, for example "Id=3,ToolNumber=1,…". The order
      /// follows GetProperties, which is not guaranteed.
      /// </summary>
      public override string ToString() {
         StringBuilder text = new StringBuilder();
         foreach(PropertyInfo property in GetType().GetProperties()) {
            text.Append($"{property.Name}={property.GetValue(this)},");
         }
         return text.Remove(text.Length-1, 1).ToString();
      }

   }
}
