using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace Melvirex.DevCom.Data
{
  public class TagPool : ObservableCollection<Tag>
  {
    public string Name { get; set; }

    public TimeSpan Interval { get; set; } = TimeSpan.FromSeconds(1.0);

    public DateTime LastUpdate => this.OrderByDescending<Tag, DateTime>((Func<Tag, DateTime>) (t => t.LastUpdate)).FirstOrDefault<Tag>()?.LastUpdate ?? DateTime.MinValue;

    public Tag this[string name] => this.FirstOrDefault<Tag>((Func<Tag, bool>) (t => t.Name.Equals(name, StringComparison.CurrentCultureIgnoreCase)));

    public Melvirex.DevCom.Packet.Constant.StatusCode Read(TagController controller) => controller.ReadTags((IList<Tag>) this);

    public Melvirex.DevCom.Packet.Constant.StatusCode Write(TagController controller) => controller.WriteTags((IList<Tag>) this);
  }
}
