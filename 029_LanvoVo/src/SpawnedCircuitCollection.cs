using System;

namespace LanvoVo
{
    /// <summary>
    /// A collection of SpawnedCircuit objects.
    /// </summary>
    [Serializable()]
    public class SpawnedCircuitCollection : RestrictedCollection<SpawnedCircuit>
    {

    }
}
