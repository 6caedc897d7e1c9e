using System;
using LanvoVo;
using AlveZa.Global;
using System.Data;

namespace LanvoVo
{
    /// <summary>
    /// This class represents a Spawned circuit in the database.
    /// </summary>
    [Serializable()]
    public class SpawnedCircuit
    {
        /// <summary>
        /// Member order sets the stored integer values; inserting or reordering members changes how
        /// existing database rows are read.
        /// </summary>
        public enum SpawnStyles
        {
            OnStart,
            OnFinal,
            OnAbort,
            OnAnyFinish,
            OnSkipAndAnyFinish,
            OnSkip,
            OnSkipAndAnyFinishExceptFail,
            OnPass
        }

        /// <summary>
        /// Create a new spawned circuit object
        /// </summary>
        /// <param name="drSpawn">A datarow from the SPAWNEDCIRCUIT database table.</param>
        public SpawnedCircuit(DataRow drSpawn)
        {
            Name = (string)drSpawn["Name"];
            // The unboxing cast requires the column to hold a boxed Int32; another numeric type
            // such as Int16 or Int64 throws InvalidCastException.
            SpawnStyle = (SpawnStyles)drSpawn["SpawnStyle"];
        }

        /// <summary>
        /// Get or set the name of this spawned circuit.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Get or set how the spawner spawns this circuit.
        /// </summary>
        public SpawnStyles SpawnStyle { get; set; }
    }
}
