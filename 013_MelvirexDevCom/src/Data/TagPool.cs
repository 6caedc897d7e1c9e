/*
 * A named, observable list of tags with its own scan interval, one second by default. Reads and
 * writes go to a TagController as one batch, name lookup ignores case and gives null when absent,
 * and LastUpdate is the newest tag time or DateTime.MinValue.
 */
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

    public DateTime LastUpdate => this.OrderByDescending(t => t.LastUpdate).FirstOrDefault()?.LastUpdate ?? DateTime.MinValue;

    public Tag this[string name] => this.FirstOrDefault(t => t.Name.Equals(name, StringComparison.CurrentCultureIgnoreCase));

    public Melvirex.DevCom.Packet.Constant.StatusCode Read(TagController controller) => controller.ReadTags(this);

    public Melvirex.DevCom.Packet.Constant.StatusCode Write(TagController controller) => controller.WriteTags(this);
  }
}
