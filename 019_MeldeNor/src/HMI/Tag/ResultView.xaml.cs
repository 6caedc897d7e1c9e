/*
 * Exposes two bindable dependency properties: a map of required tag names to values, and the
 * selected result string. Both default to null and have no change callbacks.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

namespace MeldeNor.HMI.Tag {
   public partial class ResultView : UserControl {
      public ResultView() {
         InitializeComponent();
      }
      
      /// <summary>
      /// Only replacing the dictionary counts as a property change; adding or editing entries in it
      /// raises no WPF notification.
      /// </summary>
      public static readonly DependencyProperty RequiredTagsProperty
         = DependencyProperty.Register("RequiredTags", typeof(Dictionary<string, string>), typeof(ResultView), 
            new PropertyMetadata(null));
      public Dictionary<string, string> RequiredTags {
         get => (Dictionary<string, string>) GetValue(RequiredTagsProperty);
         set => SetValue(RequiredTagsProperty, value);
      }

      public static readonly DependencyProperty SelectedResultProperty
         = DependencyProperty.Register("SelectedResult", typeof(string), typeof(ResultView), 
            new PropertyMetadata(null));
      public string SelectedResult {
         get => GetValue(SelectedResultProperty) as string;
         set => SetValue(SelectedResultProperty, value);
      }
   }
}
