/*
 * Holds the tag names and display settings for one tool as public string fields. The public
 * constructor sets every field, with each tag name defaulting to an empty string and the unit
 * defaulting to "Ounces".
 */
namespace MeldeNor.HMI.Calibration {
   public class ToolConfiguration {
      public string Number;
      public string Description;
      public string TypeTag;
      public string RequestedTag;
      public string MeasuredTag;
      public string KFactorTag;
      public string DisplayedTag;
      public string RecipeFieldTag;
      public string OutputFieldTag;
      public string Unit;

      /// <summary>
      /// Leaves every field null and can be reached only from inside the class or by reflection.
      /// </summary>
      private ToolConfiguration() { }

      public ToolConfiguration(string number, string description,
         string typeTag = "", string requestedTag = "", string measuredTag = "", string kFactorTag = "",
         string displayedTag = "", string recipeFieldTag = "", string outputFieldTag = "",
         string unit = "Ounces") {
         Number = number;
         Description = description;
         TypeTag = typeTag;
         RequestedTag = requestedTag;
         MeasuredTag = measuredTag;
         KFactorTag = kFactorTag;
         DisplayedTag = displayedTag;
         RecipeFieldTag = recipeFieldTag;
         OutputFieldTag = outputFieldTag;
         Unit = unit;
      }
   }
}
