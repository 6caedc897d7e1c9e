/*
 * Wraps a tag's name and value in a bindable object that raises PropertyChanged whenever either
 * one changes.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;
using JetBrains.Annotations;

namespace MeldeNor.HMI.Tag {
   public class TagElement : INotifyPropertyChanged {
      /// <summary>
      /// Copies the tag's name and value once. Within this code, only TagElementFactory creates
      /// these objects and keeps Value current afterwards.
      /// </summary>
      internal TagElement(AlveZa.Components.Tags.Tag tag) {
         Name = tag.Name;
         Value = tag.Value;
      }

      private string _name;
      public string Name {
         get => _name;
         set {
            if (string.Equals(_name, value, System.StringComparison.Ordinal)) return;
            _name = value;
            OnPropertyChanged();
         }
      }

      private object _value;
      public object Value {
         get => _value;
         set {
            // object.Equals means a boxed equal value raises nothing, but values of different
            // types, such as int 1 and long 1, still notify.
            if (Equals(_value, value)) return;
            _value = value;
            OnPropertyChanged();
         }
      }

      public event PropertyChangedEventHandler PropertyChanged;

      [NotifyPropertyChangedInvocator]
      protected void OnPropertyChanged([CallerMemberName] string propertyName = null) {
         PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
      }
   }
}
