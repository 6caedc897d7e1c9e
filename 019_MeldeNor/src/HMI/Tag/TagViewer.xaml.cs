/*
 * Shows a window listing the tags of a TagList by group. The constructor builds TagElements first,
 * one array per group with elements shared through TagElementFactory, and only then sets TagsList.
 * That setter derives GroupNames from the TagElements keys, so reversing the order would leave
 * GroupNames null. Each name in requiredTags becomes a RequiredTags key with an empty value.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using AlveZa;
using AlveZa.Components.Tags;
using JetBrains.Annotations;
using SourceChord.FluentWPF;

namespace MeldeNor.HMI.Tag {
   public partial class TagViewer : INotifyPropertyChanged {
      private TagList _tagsList;
      public TagViewer(TagList list, params string[] requiredTags) {
         InitializeComponent();

         // With no required tags, RequiredTags stays null rather than empty; duplicate names
         // collapse into one key.
         if (requiredTags != null && requiredTags.Length > 0) {
            RequiredTags = new Dictionary<string, string>();
            foreach (string tagName in requiredTags) {
               RequiredTags[tagName] = "";
            }
         }
         Init(list);
         TagsList = list;
      }
      
      private void Init(TagList list) {
         ObservableDictionary<string, TagElement[]> dict = new ObservableDictionary<string, TagElement[]>();
         foreach (TagGroup group in list.TagGroups) {
            // A later group with the same name replaces an earlier one. Any tag value that is not
            // an AlveZa Tag makes the cast throw.
            dict[group.GroupName] =
               group.Tags.Values.Cast<AlveZa.Components.Tags.Tag>().Select(TagElementFactory.Value).ToArray();
         }

         TagElements = dict;
      }

      public event PropertyChangedEventHandler PropertyChanged;

      public ObservableDictionary<string, TagElement[]> TagElements {
         get => _tagElements;
         set {
            if (Equals(_tagElements, value)) return;
            _tagElements = value;
            OnPropertyChanged();
         }
      }
      private ObservableDictionary<string, TagElement[]> _tagElements;

      public TagList TagsList {
         get => _tagsList;
         set {
            if (Equals(_tagsList, value)) return;
            _tagsList = value;
            OnPropertyChanged();
            // Setting TagsList after construction does not rebuild TagElements; GroupNames is
            // taken from the existing elements, and a later TagElements assignment does not
            // refresh it.
            GroupNames = TagElements?.Keys.ToArray();
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(TagsList)));
         }
      }

      public Dictionary<string, string> RequiredTags {
         get => _requiredTags;
         set {
            if (Equals(_requiredTags, value)) return;
            _requiredTags = value;
            OnPropertyChanged();
         }
      }
      private Dictionary<string, string> _requiredTags;

      public string[] GroupNames {
         get => _groupNames;
         set {
            if (Equals(_groupNames, value)) return;
            _groupNames = value;
            OnPropertyChanged();
         }
      }
      private string[] _groupNames;

      [NotifyPropertyChangedInvocator]
      protected void OnPropertyChanged([CallerMemberName] string propertyName = null) {
         PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
      }
   }
}
