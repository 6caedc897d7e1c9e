/*
 * Models a component with a name, a display text and a list of part numbers, built either fresh
 * with a time-based name or from a row of a DataSet. The Name and Display setters go through
 * SetField, which stores the value and then raises PropertyChanged. For Name only, it first raises
 * PropertyChanged_WithValues with the old and new values. Constructors assign the fields directly,
 * so they raise no events.
 */
using AlveZa;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Runtime.CompilerServices;

namespace ValleTro
{
    // Component class.
    [Serializable]
    public class Component : INotifyPropertyChanged
    {
        // Delegates.
        public delegate void PropertyChanged_WithValuesEventHandler(object sender, PropertyChangedWithValuesEventArgs e);

        // Fields.
        private string name;
        private string display;

        // Events.

        // Event raised when a property with Name, OldValue and NewValue is changed.
        public event PropertyChanged_WithValuesEventHandler PropertyChanged_WithValues;
        protected void OnNameChanged(object OldValue, object NewValue)
        {
            PropertyChanged_WithValues?.Invoke(this, new PropertyChangedWithValuesEventArgs(OldValue, NewValue));
        }

        // Notifies clients that a property value has changed.
        public event PropertyChangedEventHandler PropertyChanged;
        // Raise 'PropertyChanged' event.
        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        // 'Name' property.
        public string Name
        {
            get => name;
            set => SetField(ref name, value);
        }

        // 'Display' property.
        public string Display
        {
            get => display;
            set => SetField(ref display, value);
        }

        // 'PartNumbers' property.
        public List<string> PartNumbers { get; } = new List<string>();

        // Default constructor.
        public Component()
        {
            // Ticks count 100-nanosecond intervals, so components created at different ticks get
            // different default names.
            name = "New Component " + DateTime.Now.Ticks.ToString();
            display = "Automatic Component Name";
        }

        // Constructor based on a database row.
        public Component(DataRow dr)
        {
            name = (string)dr["NAME"];
            display = (string)dr["DISPLAY"];
            // Finds this component's part numbers in the PARTNUMBER table of the same DataSet;
            // with COMPONENT_Id 7 the filter string is "COMPONENT_Id=7". NAME, DISPLAY and NUMBER
            // must hold strings, because the casts throw on DBNull.
            foreach (DataRow partNoDr in dr.Table.DataSet.Tables["PARTNUMBER"].Select("COMPONENT_Id=" + dr["COMPONENT_Id"]?.ToString()))
            {
                PartNumbers.Add((string)partNoDr["NUMBER"]);
            }
        }

        // Set new field value.
        protected bool SetField<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(field, value)) return false;
            // CallerMemberName supplies the calling property's name, so only the Name setter
            // reaches this branch.
            if (propertyName.ToUpper() == "NAME")
            {
                // Runs before the assignment below, so name still holds the old value, and
                // handlers that read Name see it unchanged.
                OnNameChanged(name, value);
            }
            field = value;
            OnPropertyChanged(propertyName);
            return true;
        }
    }
}
