/*
 * Shows a list of group names and tracks the chosen one. Assigning GroupNames focuses PART_Box and
 * resets SelectedGroup to the first name, or to null for a null or empty array. Both values are
 * dependency properties and also raise PropertyChanged, so one change can be reported more than
 * once.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Controls;
using JetBrains.Annotations;

namespace MeldeNor.HMI.Tag {
   public partial class GroupSelector : INotifyPropertyChanged {
      public GroupSelector() {
         InitializeComponent();
      }

      public event PropertyChangedEventHandler PropertyChanged;

      /// <summary>
      /// The callback runs on every change, including changes made by bindings. A set through the
      /// CLR setter therefore runs OnGroupNamesChanged twice: once here and once in the setter.
      /// </summary>
      public static readonly DependencyProperty GroupNamesProperty
         = DependencyProperty.Register("GroupNames", typeof(string[]), typeof(GroupSelector),
            new PropertyMetadata(null, (sender, args) => {
               (sender as GroupSelector)?.OnGroupNamesChanged();
            }));

      public static readonly DependencyProperty SelectedGroupProperty
         = DependencyProperty.Register("SelectedGroup", typeof(string), typeof(GroupSelector),
            new PropertyMetadata(null, (sender, args) => {
               (sender as GroupSelector)?.PropertyChanged?.Invoke(sender, new PropertyChangedEventArgs("SelectedGroup"));
            }));

      public void OnGroupNamesChanged() {
         PART_Box.Focus();
         // For example, {"A","B"} selects "A".
         SelectedGroup = GroupNames != null && GroupNames.Length > 0 ? GroupNames[0] : null;
         PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(GroupNames)));
      }
      public string[] GroupNames {
         get => GetValue(GroupNamesProperty) as string[];
         set {
            // Equals compares array references, so a new array with the same names still counts as
            // a change.
            if (Equals(GroupNames, value)) return;
            SetValue(GroupNamesProperty, value);
            OnGroupNamesChanged();
            OnPropertyChanged();
         }
      }
      public string SelectedGroup {
         get => GetValue(SelectedGroupProperty) as string;
         set {
            if (string.Equals(SelectedGroup, value, System.StringComparison.Ordinal)) return;
            SetValue(SelectedGroupProperty, value);
            OnPropertyChanged();
         }
      }

      [NotifyPropertyChangedInvocator]
      protected void OnPropertyChanged([CallerMemberName] string propertyName = null) {
         PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
      }
   }
}
