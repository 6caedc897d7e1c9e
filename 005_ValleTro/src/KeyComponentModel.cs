/*
 * Represents a model number with its recipe and the key components that belong to it. The DataRow
 * constructor walks the DataSet in two levels: it selects KEYCOMPONENT rows by MODEL_Id, and each
 * KeyComponent in turn selects its own VALIDVALUE rows. ModelNumber and Recipe raise
 * PropertyChanged through SetField when their value changes. KeyComponents reports additions
 * through its collection events.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Runtime.CompilerServices;

namespace ValleTro
{
    //
    // Summary:
    //		KeyComponentModel Class.
    //
    public class KeyComponentModel : INotifyPropertyChanged
    {
        private string modelNumber;
        private string recipe;
        /// <summary>
        /// The property is get-only, so the collection is edited in place and subscribers to its
        /// change events stay attached.
        /// </summary>
        public ObservableCollection<KeyComponent> KeyComponents { get; } = new ObservableCollection<KeyComponent>();

        // Notifies clients that a property value has changed.
        public event PropertyChangedEventHandler PropertyChanged;

        // Raise 'PropertyChanged' event.
        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        // Set new field value.
        protected bool SetField<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(field, value)) return false;
            field = value;
            OnPropertyChanged(propertyName);
            return true;
        }

        // 'ModelNumber' property.
        public string ModelNumber
        {
            get => modelNumber;
            set => SetField(ref modelNumber, value);
        }

        // 'Recipe' property.
        public string Recipe
        {
            get => recipe;
            set => SetField(ref recipe, value);
        }

        // Constructor reading from and existing row in the data base.
        public KeyComponentModel(DataRow dr)
        {
            // Names.
            modelNumber = (string)dr["MODELNUMBER"];
            recipe = (string)dr["RECIPE"];

            // Key components.
            foreach (DataRow keyComponent in dr.Table.DataSet.Tables["KEYCOMPONENT"].Select("MODEL_Id=" + dr["MODEL_Id"].ToString()))
            {
                // These adds happen during construction, before any handler can subscribe, so no
                // subscriber sees collection events for these items.
                KeyComponents.Add(new KeyComponent(keyComponent));
            }
        }

        // Default constructor;
        public KeyComponentModel()
        {
        }
    }
}
