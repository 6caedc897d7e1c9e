/*
 * Builds a tag cache from the controller. It lists the top-level tags and maps each name to its
 * instance ID cut to 16 bits. For each name starting with "Program:" it lists that program's tags
 * and adds them under "program.tag" names. Nothing is awaited, so the method runs synchronously.
 */
using Melvirex.DevCom.Data;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace Melvirex.DevCom.Packet.Instance
{
    public class TagListData
    {
        public List<TagInstanceData> CachedTagData { get; set; } = new List<TagInstanceData>();
        public Dictionary<string, ushort> InstanceMap { get; } = new Dictionary<string, ushort>();

        internal static async Task<TagListData> CacheData(TagController controller)
        {
            var result = new TagListData()
            {
                CachedTagData = controller.ReadTagInstanceData()
            };

            foreach (var instance in result.CachedTagData)
            {
                result.InstanceMap[instance.Name] = (ushort)instance.InstanceId;
            }

            // GroupBy reads its whole source before yielding the first group, so the Add calls
            // below don't change the list while it is enumerated; each program entry is its own
            // key holding one tag list.
            var structInstances = result.CachedTagData
                .Where(instance => instance.Name.StartsWith("Program:", System.StringComparison.Ordinal))
                .GroupBy(p => p, p => controller.ReadTagInstanceData(p.Name));
            foreach (var programGroup in structInstances)
            {
                var program = programGroup.Key;
                foreach (var programTags in programGroup)
                {
                    foreach (var programTag in programTags)
                    {
                        result.InstanceMap[program.Name + "." + programTag.Name] = (ushort)programTag.InstanceId;
                        result.CachedTagData.Add(programTag);
                    }
                }
            }
            return result;
        }
    }
}
