/*
 * Indexes leak prompts by exact Name, returning the first match or null.
 */
using System;
using System.Data;
using System.Linq;
using LanvoVo;

namespace LanvoVo;

[Serializable]
public class LeakPromptCollection : RestrictedCollection<LeakPrompt>
{
    public LeakPrompt this[string sKey] => List.Cast<LeakPrompt>().FirstOrDefault(R => R.Name == sKey);
}
