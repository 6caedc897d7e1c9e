/*
 * Holds one critical configuration issue as read-only, serializable data: a name, display text,
 * description and action given at construction, plus a generated identifier and an ignore-until
 * time. CriticalConfigurationCollection gathers such issues in a ConcurrentBag.
 */
using System;
using System.Collections.Concurrent;

namespace MeldeNor.Engine.CriticalConfiguration
{
    [Serializable]public class CriticalConfigurationIssue
    {
        private string _name, _GUID, _display, _description, _action;

        private DateTime _ignoreTill;
        public CriticalConfigurationIssue(string name, string display, string description, string action)
        {
            _name = name;
            _display = display;
            _description = description;
            _action = action;
            // Each instance gets a fresh GUID string, so two issues built from identical text
            // still have different GUIDs.
            _GUID = Guid.NewGuid().ToString();

            // No member of this class reassigns the field, so IgnoreTill stays DateTime.MinValue.
            _ignoreTill = DateTime.MinValue;
        }

        public string Name { get { return _name; } }
        public string GUID {
            get { return _GUID; }
        }
        public string Display { get { return _display; } }
        public string Description { get { return _description; } }
        public string Action { get { return _action; } }
        public DateTime IgnoreTill { get { return _ignoreTill; } }
    }


    [Serializable]public class CriticalConfigurationCollection : ConcurrentBag<CriticalConfigurationIssue> { }
}
