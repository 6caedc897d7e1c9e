/*
 * Lets the user choose a start and a stop date-time and raises DatesChosen with both values when
 * Load is clicked, but only if the stop is later than the start; otherwise it shows a warning box.
 * The constructor hooks Load before InitializeComponent builds the pickers, and the Load handler
 * then sets their custom display format.
 */
using Microsoft.VisualBasic;
using System;
using System.Windows.Forms;

namespace AlveZa
{
    public partial class DateTimePickerForm : Form
    {
        public DateTimePickerForm()
        {
            Load += frmDateTimePicker_Load;
            InitializeComponent();
        }

        private void frmDateTimePicker_Load(object sender, EventArgs e)
        {
            // Both pickers already have Format set to Custom by the designer, so this pattern
            // takes effect as soon as it is assigned: month/day/year with a 12-hour clock, seconds
            // and AM/PM.
            dtStart.CustomFormat = "MM/dd/yyyy - hh:mm:ss tt";
            dtStop.CustomFormat = "MM/dd/yyyy - hh:mm:ss tt";
        }

        public delegate void DatesChosenEventHandler(object sender, DateTime dtStart, DateTime dtStop);

        public event DatesChosenEventHandler DatesChosen;

        private void cmdLoad_Click(object sender, EventArgs e)
        {
            // The comparison is strict, so equal start and stop values are rejected along with a
            // reversed range.
            if (dtStop.Value > dtStart.Value)
            {
                if (DatesChosen != null)
                {
                    DatesChosen(this, dtStart.Value, dtStop.Value);
                }
            }
            else
            {
                Interaction.MsgBox("You must pick a stop date AFTER the start date.", MsgBoxStyle.Exclamation, "Invalid Date Range");
            }
        }
    }
}
