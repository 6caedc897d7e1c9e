/*
 * Keeps exactly one TagElement per tag in a static map and pushes every tag value change into that
 * element.
 */
using System.Collections.Generic;
using AlveZa.Components.Tags;

namespace MeldeNor.HMI.Tag {
   public class TagElementFactory {
      private static Dictionary<AlveZa.Components.Tags.Tag, TagElement> Mapping { get; set; } = 
         new Dictionary<AlveZa.Components.Tags.Tag, TagElement>();

      static TagElementFactory() {
         // Subscribes once, to a static event, so a value change on any tag creates an element for
         // that tag if none exists. Nothing here removes entries from the map.
         AlveZa.Components.Tags.Tag.ValueChanged += (sender, args) => {
            var tag = ((TagEventArgs)args).Tag;
            Value(tag).Value = tag.Value;
         };
      }

      public static TagElement Value(AlveZa.Components.Tags.Tag tag) {
         if (!Mapping.ContainsKey(tag)) {
            Mapping[tag] = new TagElement(tag);
         }

         return Mapping[tag];
      }
   }
}
