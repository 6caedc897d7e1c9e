/*
 * Base for items that carry an Identity string and announce property changes through
 * PropertyChanged.
 */
using System.Runtime.CompilerServices;

namespace DorsaTia
{
    [System.Serializable()]
    public abstract class PropertyNotifier
    {
        public abstract string Identity { get; }
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));

        }

        protected bool SetField<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            // Equal values leave the field untouched and raise nothing; otherwise a setter in a
            // property called Name gets propertyName "Name" from the compiler and raises
            // PropertyChanged for it.
            if (System.Collections.Generic.EqualityComparer<T>.Default.Equals(field, value)) return false;
                
            field = value;
            OnPropertyChanged(propertyName);
            return true;
        }
    }
}
