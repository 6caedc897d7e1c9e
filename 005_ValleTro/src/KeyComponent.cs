/*
 * Holds a key component's name and the part numbers accepted for it. The list is filled either
 * from a supplied sequence or from the VALIDVALUE rows of the row's DataSet. Only Name raises
 * PropertyChanged; ValidValues is a plain list whose changes notify no one.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Runtime.CompilerServices;

namespace ValleTro
{
    //
    // Summary:
    //		KeyComponent Class.
    //
    public class KeyComponent : INotifyPropertyChanged
    {
        private string name;
        public List<string> ValidValues { get; } = new List<string>();

        public KeyComponent(string name, IEnumerable<string> partNumbers)
        {
            this.name = name;
            ValidValues.AddRange(partNumbers);
        }

        public KeyComponent(DataRow dr)
        {
            // Names
            name = (string)dr["NAME"];

            // Valid parts.
            foreach (DataRow partNo in dr.Table.DataSet.Tables["VALIDVALUE"].Select("KEYCOMPONENT_Id=" + dr["KEYCOMPONENT_Id"]?.ToString()))
            {
                // Rows come from VALIDVALUE filtered by this row's KEYCOMPONENT_Id. A DBNull
                // PARTNUMBER makes the cast throw, while empty strings are skipped below.
                string partNumber = (string)partNo["PARTNUMBER"];
                if (!string.IsNullOrEmpty(partNumber))
                {
                    ValidValues.Add(partNumber);
                }
            }
        }

        public string Name
        {
            get => name;
            set => SetField(ref name, value);
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        protected bool SetField<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            // Returns false and raises nothing when the value is unchanged, so setting the same
            // name twice notifies only once.
            if (EqualityComparer<T>.Default.Equals(field, value)) return false;
            field = value;
            OnPropertyChanged(propertyName);
            return true;
        }
    }
}
