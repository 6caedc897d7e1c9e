/*
 * Attribute carrying a plugin's name, description, author and optional security token; nothing
 * here enforces the Required markers.
 */
using System;
using Microsoft.Build.Framework;

namespace ZenraNex
{
    public class PluginData : Attribute
    {
        [Required]
        public string Name { get; set; }

        [Required]
        public string Description { get; set; }

        [Required]
        public string Author { get; set; }

        public string SecurityToken { get; set; }
    }
}
