using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace MeldeNor.Engine.Units
{
    /// <summary>
    /// A common representation of a unit, with different variants and a static method for discovering them in free text
    /// </summary>
    public class Unit
    {
        public Unit(params string[] variants)
        {
            SetVariants(variants);
        }

        /// <summary>
        /// Each given variant expands into three forms, so "gpm" yields "(gpm)", "(gpm.)" and
        /// "gpm.". The bare text itself is not kept.
        /// </summary>
        protected void SetVariants(string[] variants)
        {
            var produced = new List<string>();
            Array.ForEach(variants, v =>
            {
                produced.AddRange(ProduceVariants(v));
            });
            Variants = produced;
        }

        protected static string[] ProduceVariants(string input)
        {
            return new string[]
            {
                $"({input})",
                $"({input}.)",
                $"{input}."
            };
        }

        public string Name { get; set; }

        public List<string> Variants { get; set; }

        //Secondary assignment
        public string Group { get; set; }

        #region Unit selection
        public bool StartCapitalized = true;


        /// <summary>
        /// Get a list of every unit defined here
        /// </summary>
        /// <returns></returns>
        public static List<Unit> GetAll()
        {
            //Get all units
            List<Unit> units = new List<Unit>();

            //Get every class in this namespace
            Type[] types;
            try { types = System.Reflection.Assembly.GetExecutingAssembly().GetTypes(); }
            // Where the WPF assemblies are missing (as under Mono) the classes built on them do not load;
            // the unit classes still do.
            catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
            types
              .Where(t => t.IsClass && t.Namespace == typeof(Unit).Namespace)
              .ToList()
              .ForEach(t =>
              {
                  //With it's reflection, get every parameter of this class, flagging it's type in it's name for grouping
                  for (int i = 0; i < t.GetFields().Length; i++)
                  {
                      // GetFields() returns public fields only, so only public static Unit fields
                      // of classes in this namespace are collected.
                      FieldInfo fi = t.GetFields()[i];
                      string GroupName = t.Name;

                      //Only get static parameters
                      if (fi.IsStatic)
                      {
                          Object parameter = fi.GetValue(null);
                          if (parameter is Unit)
                          {
                              Unit unit = (Unit)parameter;
                              // Sets Group on the shared field instance, so a unit reachable from
                              // two classes keeps the last class name.
                              unit.Group = GroupName;

                              units.Add(unit);
                          }
                      }
                  }
              });

            return units;
        }

        public static Unit FindUnit(string input)
        {
            // Input must not be null. Both it and the variants are compared in lower case.
            input = input.ToLower();

            //grab all possible unit
            var units = GetAll();

            //breakup the tag based on common unit seperators
            var strings = input.Split(new string[] { " ", ":", "-", "(", "%%" }, StringSplitOptions.None);

            //if there are no results
            if (strings.Length == 0)
                return null;

            //grab the last string, the best guess for the unit, and trim it
            var trimmedInput = strings[strings.Length - 1].Trim();

            //create a list of best guesses for all unit variants
            Dictionary<Unit, int> closest = new Dictionary<Unit, int>();
            units.ForEach(u =>
            {
                foreach (var variant in u.Variants)
                {
                    // "flow rate (gpm)" leaves "gpm)" as the last token. Its distances to "(gpm)",
                    // "(gpm.)" and "gpm." are 1, 2 and 1, so that unit scores 1.
                    var curDist = LevenshteinDistance(trimmedInput, variant.ToLower());

                    //small distances first
                    if (closest.ContainsKey(u))
                    {
                        if (closest[u] > curDist)
                            closest[u] = curDist;
                    }
                    else
                        closest.Add(u, curDist);
                }
            });

            //Get the most likely unit here via distances
            int smallest = closest.Min(c => c.Value);
            // Always returns some unit, however distant the match. Ties go to the first tied unit
            // enumerated. With no units found, Min throws.
            return closest.Where(c => c.Value == smallest).ToArray()[0].Key;
        }

        public static string RemoveUnit(string input, Unit unit)
        {
            // A null unit yields an empty string, not the input.
            if (unit is null)
                return "";

            foreach (var variant in unit.Variants)
            {
                // Each variant is stripped at most once, case-insensitively, in list order. "Flow
                // (GPM.)" loses "(gpm.)" and trims to "Flow".
                input = input.RemoveFromEnd(variant);
            }
            return input.TrimEnd(' ');
        }

        public static string AddUnit(string toAdd, Unit unit)
        {
            // Index 1 is the "(x.)" form of the first variant and exists whenever at least one
            // variant was given, so "gpm" gives "12 (gpm.)".
            return toAdd + " " + unit.Variants[1];
        }

        public static string AddUnit(string toAdd, string variant)
        {
            return toAdd  + " " + variant;
        }


        /// <summary>
        /// https://www.dotnetperls.com/levenshtein
        /// </summary>
        /// <param name="s"></param>
        /// <param name="t"></param>
        /// <returns></returns>
        static int LevenshteinDistance(string s, string t)
        {
            int n = s.Length;
            int m = t.Length;
            // Edit distance where insertion, deletion and substitution each cost 1. An empty
            // string's distance is the other string's length.
            int[,] dist = new int[n + 1, m + 1];
            // Step 1
            if (n == 0)
            {
                return m;
            }
            if (m == 0)
            {
                return n;
            }
            // Step 2
            for (int i = 0; i <= n; dist[i, 0] = i++)
            {
            }
            for (int j = 0; j <= m; dist[0, j] = j++)
            {
            }
            // Step 3
            for (int i = 1; i <= n; i++)
            {
                //Step 4
                for (int j = 1; j <= m; j++)
                {
                    // Step 5
                    int cost = (t[j - 1] == s[i - 1]) ? 0 : 1;
                    // Step 6
                    dist[i, j] = Math.Min(Math.Min(dist[i - 1, j] + 1, dist[i, j - 1] + 1), dist[i - 1, j - 1] + cost);
                }
            }
            // Step 7
            return dist[n, m];
        }

        #endregion

    }
    public static class StringExtensions
    {
        public static string RemoveFromEnd(this string s, string suffix)
        {
            if (s.ToLower().EndsWith(suffix.ToLower()))
            {
                return s.Substring(0, s.Length - suffix.Length);
            }
            return s;
        }
    }
}
