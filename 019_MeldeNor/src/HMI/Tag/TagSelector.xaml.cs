/*
 * Lists the tags of the chosen Group from TagElements, ordered by fuzzy match against SearchText.
 * SelectedGroup is computed rather than stored, so each change to Group, TagElements or SearchText
 * raises "SelectedGroup" to make bindings re-read it. With empty search text the stored array is
 * returned as is; otherwise a sorted copy is returned.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using AlveZa;
using FuzzySharp;
using JetBrains.Annotations;

namespace MeldeNor.HMI.Tag {
   public partial class TagSelector : INotifyPropertyChanged {
      /// <summary>
      /// Called only from the SearchText callback, with null and default arguments; it ignores them
      /// and just raises "SelectedGroup".
      /// </summary>
      private void SearchTextChanged(DependencyObject d, DependencyPropertyChangedEventArgs e) {
         PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("SelectedGroup"));
      }

      public TagSelector() {
         InitializeComponent();
      }

      public event PropertyChangedEventHandler PropertyChanged;

      public static readonly DependencyProperty GroupProperty
         = DependencyProperty.Register("Group", typeof(string), typeof(TagSelector),
            new PropertyMetadata(null, (sender, args) => {
               (sender as TagSelector)?.PropertyChanged?.Invoke(sender, new PropertyChangedEventArgs("SelectedGroup"));
            }));
      public static readonly DependencyProperty SelectedTagProperty
         = DependencyProperty.Register("SelectedTag", typeof(TagElement), typeof(TagSelector),
            new PropertyMetadata(null, (sender, args) => {
               (sender as TagSelector)?.PropertyChanged?.Invoke(sender, new PropertyChangedEventArgs("SelectedTag"));
            }));
      public static readonly DependencyProperty TagElementsProperty
         = DependencyProperty.Register("TagElements", typeof(ObservableDictionary<string, TagElement[]>), 
            typeof(TagSelector), new PropertyMetadata(null, (sender, args) => {
               (sender as TagSelector)?.PropertyChanged?.Invoke(sender, new PropertyChangedEventArgs("TagElements"));
            }));
      public static readonly DependencyProperty SearchTextProperty 
         = DependencyProperty.Register("SearchText", typeof(string), typeof(TagSelector), new PropertyMetadata(null,
            (sender, args) => { (sender as TagSelector)?.SearchTextChanged(null, default); }));
      
      public string Group {
         get => GetValue(GroupProperty) as string;
         set {
            if (string.Equals(Group, value, System.StringComparison.Ordinal)) return;
            SetValue(GroupProperty, value);
            OnPropertyChanged(nameof(SelectedGroup));
            OnPropertyChanged();
         }
      }

      public TagElement SelectedTag {
         get => GetValue(SelectedTagProperty) as TagElement;
         set {
            if (Equals(SelectedTag, value)) return;
            SetValue(SelectedTagProperty, value);
            OnPropertyChanged();
         }
      }
      public ObservableDictionary<string, TagElement[]> TagElements {
         get => (ObservableDictionary<string, TagElement[]>)GetValue(TagElementsProperty);
         set {
            if (Equals(TagElements, value)) return;
            SetValue(TagElementsProperty, value);
            OnPropertyChanged(nameof(SelectedGroup));
            OnPropertyChanged();
         }
      }

      /// <summary>
      /// A null Group yields an empty array. A Group that is not a key of TagElements throws
      /// KeyNotFoundException in GetSortedElements.
      /// </summary>
      public TagElement[] SelectedGroup =>
         (Group != null ? GetSortedElements() : new TagElement[0]);

      private TagElement[] GetSortedElements() {
         if (string.IsNullOrEmpty(SearchText)) {
            return TagElements[Group];
         }

         List<TagElement> list = TagElements[Group].ToList();
         // List.Sort is not stable, so tags with equal scores may come out in any order.
         list.Sort(CompareTags);
         return list.ToArray();
      }

      /// <summary>
      /// Each ratio is 0 to 100. Subtracting x's score from y's puts higher-scoring tags first, and
      /// name and value carry equal weight. Example: name scores x 40 and y 90 give 50, and value
      /// scores x 10 and y 0 give -10. The result is 25 + -5 = 20, so y sorts before x. A null name
      /// or value scores 0.
      /// </summary>
      private int CompareTags(TagElement x, TagElement y) {
         string searchString = SearchText.ToLower();
         int nameScore = (y.Name == null ? 0 : Fuzz.PartialTokenSortRatio(y.Name.ToLower(), searchString)) - 
                      (x.Name == null ? 0 : Fuzz.PartialTokenSortRatio(x.Name.ToLower(), searchString));
         int valueScore = (y.Value == null ? 0 : Fuzz.PartialTokenSortRatio(y.Value.ToString().ToLower(), searchString)) - 
                      (x.Value == null ? 0 : Fuzz.PartialTokenSortRatio(x.Value.ToString().ToLower(), searchString));
         return nameScore / 2 + valueScore / 2;
      }

      public string SearchText {
         get => (string) GetValue(SearchTextProperty);
         set {
            if (string.Equals(SearchText, value, System.StringComparison.Ordinal)) return;
            SetValue(SearchTextProperty, value);
            // Together with the metadata callback, this raises "SearchText" twice and
            // "SelectedGroup" twice per set through the setter.
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(SearchText)));
            OnPropertyChanged(nameof(SelectedGroup));
            OnPropertyChanged();
         }
      }

      [NotifyPropertyChangedInvocator]
      protected void OnPropertyChanged([CallerMemberName] string propertyName = null) {
         PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
      }
   }
}
