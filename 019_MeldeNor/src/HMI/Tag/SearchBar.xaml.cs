/*
 * Provides a search box whose SearchText is a dependency property that also raises
 * PropertyChanged. A set through the CLR setter raises "SearchText" three times: from the metadata
 * callback, from the explicit invoke and from OnPropertyChanged.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using JetBrains.Annotations;

namespace MeldeNor.HMI.Tag {
   public partial class SearchBar : INotifyPropertyChanged {
      public SearchBar() {
         InitializeComponent();
      }

      public event PropertyChangedEventHandler PropertyChanged;

      public static readonly DependencyProperty SearchTextProperty
         = DependencyProperty.Register("SearchText", typeof(string), typeof(SearchBar),
            new PropertyMetadata(null, (sender, args) => {
               (sender as SearchBar)?.PropertyChanged?.Invoke(sender, new PropertyChangedEventArgs("SearchText"));
            }));
      public string SearchText {
         get => (string)GetValue(SearchTextProperty);
         set {
            // The comparison is ordinal, so a case-only edit counts as a change and null differs
            // from an empty string.
            if (string.Equals(SearchText, value, System.StringComparison.Ordinal)) return;
            SetValue(SearchTextProperty, value);
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(SearchText)));
            OnPropertyChanged();
         }
      }

      [NotifyPropertyChangedInvocator]
      protected void OnPropertyChanged([CallerMemberName] string propertyName = null) {
         PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
      }
   }
}
