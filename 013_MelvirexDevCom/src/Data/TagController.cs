/*
 * Reads and writes controller tags over a DeviceConnection. Each request is built, wrapped in an
 * unconnected send request, exchanged synchronously, and its reply is decoded for service, status
 * and data. Batch reads split into array tags, fetched per array as one fragmented range read, and
 * plain tags, packed into multi-service requests whose replies are matched to tags in order. Bit
 * tags are written by reading, changing and writing back their parent word. Fragmented replies are
 * followed by repeat requests at a growing offset until success, and the collected bytes become
 * tag values through TagUtilities.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Melvirex.DevCom.Builders;
using Melvirex.DevCom.Licensing;
using Melvirex.DevCom.Network;
using Melvirex.DevCom.Packet;
using Melvirex.DevCom.Packet.Constant;
using Melvirex.DevCom.Packet.Instance;
using Melvirex.DevCom.Packet.Message;
using MessageBuilder = Melvirex.DevCom.Builders.MessageBuilder;

namespace Melvirex.DevCom.Data
{
  public class TagController
  {
    public DeviceConnection Connection { get; set; }

    /// <summary>
    /// Throws LicenseException when no license is active, so no controller can be built without
    /// one; the connection itself is stored unchecked.
    /// </summary>
    public TagController (DeviceConnection connection)
    {
      if (!ApplicationLicenseProvider.IsLicenseActive())
        throw new LicenseException(this.GetType(), (object) "License invalid!");
      this.Connection = connection;
    }

    public async Task<TagListData> GetTagListData() => await TagListData.CacheData(this);

    /// <summary>
    /// Empty input succeeds without any exchange. Tags whose path carries an array index go through
    /// ReadArrayTags and the rest through multi-service reads. Both groups are always attempted,
    /// and when both fail the array status is the one returned.
    /// </summary>
    public StatusCode ReadTags(IList<Tag> tags)
    {
      if (!tags.Any())
        return StatusCode.Success;
      List<Tag> arrayTags = tags.Where(tag => tag.TagPath.ArrayValue != null).ToList();
      StatusCode arrayStatus = StatusCode.Success;
      if (arrayTags.Count > 0)
        arrayStatus = this.ReadArrayTags(arrayTags);
      StatusCode plainStatus = StatusCode.Success;
      // Except yields distinct items, so a tag listed twice is read only once.
      List<Tag> plainTags = tags.Except(arrayTags).ToList();
      if (plainTags.Count > 0)
        plainStatus = this.SendMultiServiceMessages(plainTags, MultiServiceBuilder.BuildMultiReadTagServices(plainTags));
      if (arrayStatus != StatusCode.Success)
        return arrayStatus;
      return plainStatus != StatusCode.Success ? plainStatus : StatusCode.Success;
    }

    /// <summary>
    /// For each array prefix, requests one contiguous range from the lowest to the highest
    /// requested index and decodes it into the elements. A missing response returns IncorrectData
    /// at once, and any exception also becomes IncorrectData.
    /// </summary>
    public StatusCode ReadArrayTags(IList<Tag> tags)
    {
      StatusCode result = StatusCode.Success;
      try
      {
        foreach (IGrouping<string, Tag> arrayGroup in tags.GroupBy(tag => tag.TagPath.ArrayPrefix))
        {
          // Sorting by index lines the elements up with the order of values in the range reply.
          List<Tag> elements = arrayGroup.OrderBy<Tag, object>(t => t.TagPath.ArrayValue.Value).ToList();
          Tag firstElement = elements.FirstOrDefault();
          Tag lastElement = elements.LastOrDefault();
          DataType dataType = DataType.Unknown;
          if (firstElement != null && lastElement != null)
          {
            int firstIndex = firstElement.TagPath.ArrayValue.Value;
            // Indices 4, 5 and 6 give firstIndex 4 and elementCount 6 - 4 + 1 = 3.
            int elementCount = lastElement.TagPath.ArrayValue.Value - firstIndex + 1;
            StatusCode status = StatusCode.FragmentedResponse;
            List<byte> byteList = new List<byte>();
            // Each round passes the bytes gathered so far as the offset: a first reply of 480 data
            // bytes adds 478 after its two-byte type code is dropped, so the next offset is 478.
            while (status == StatusCode.FragmentedResponse)
            {
              SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(MessageBuilder.BuildReadFragmentedTag(firstElement, Convert.ToUInt16(elementCount), Convert.ToUInt16(byteList.Count)), 1000);
              SendData sendData = new SendData();
              Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
              if (encapsulation == null)
                return StatusCode.IncorrectData;
              sendData.Read(encapsulation);
              MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
              if (dataType == DataType.Unknown)
                dataType = (DataType) BitConverter.ToUInt16(fromResponse.Data.Take(2).ToArray(), 0);
              byteList.AddRange(fromResponse.Data.Skip(2));
              status = fromResponse.Status;
            }
            // Values are assigned even when the last status is an error, so a partly received
            // array gets whatever bytes arrived; that status becomes the result.
            this.ReadTagsFromData(new Queue<Tag>(elements), byteList.ToArray());
            if (status != StatusCode.Success)
              result = status;
          }
        }
      }
      catch (Exception ex)
      {
        return StatusCode.IncorrectData;
      }
      return result;
    }

    /// <summary>
    /// Tags with a bit index below 255 are written one at a time through WriteTag, which turns each
    /// into a read-modify-write of its parent word. The rest go as multi-service writes, and only
    /// that batch's status is returned.
    /// </summary>
    public StatusCode WriteTags(IList<Tag> tags)
    {
      Tag[] bitTags = tags.Where(tag => tag.BitIndex < byte.MaxValue).ToArray();
      foreach (Tag tag in bitTags)
        this.WriteTag(tag);
      Tag[] wordTags = tags.Except(bitTags).ToArray();
      MessageRouter[] routers = MultiServiceBuilder.BuildMultiWriteTagServices(wordTags).ToArray();
      return this.SendMultiServiceMessages(wordTags, routers);
    }

    /// <summary>
    /// Matches embedded replies to tags strictly in order through one queue shared by every
    /// request, so the routers must cover the tags in the same order. A read reply fills its tag, a
    /// write reply just consumes it, and a failed embedded reply is logged and its tag skipped. No
    /// response returns InvalidSession.
    /// </summary>
    private StatusCode SendMultiServiceMessages(
      IEnumerable<Tag> tags,
      IEnumerable<MessageRouter> routers)
    {
      Queue<Tag> pendingTags = new Queue<Tag>(tags);
      StatusCode statusCode = StatusCode.Success;
      foreach (MessageRouter router in routers as MessageRouter[] ?? routers.ToArray())
      {
        SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(router, 1000);
        SendData sendData = new SendData();
        Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
        if (encapsulation == null)
          return StatusCode.InvalidSession;
        sendData.Read(encapsulation);
        MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
        if (fromResponse.Service == MessageService.CipMultiRequestReply)
        {
          // EmbeddedServiceError still carries per-service replies, so it is parsed like success
          // and each embedded status decides.
          if (fromResponse.Status == StatusCode.Success || fromResponse.Status == StatusCode.EmbeddedServiceError)
          {
            byte[] reply = fromResponse.Data.ToArray();
            if (reply.Length < 2)
              return StatusCode.IncorrectData;
            BinaryStream binaryStream = new BinaryStream(new MemoryStream(reply));
            ushort serviceCount = binaryStream.UShort();
            // Layout is a count, one offset per service, then the replies; two services give a
            // header of 2 + 2 * 2 = 6 bytes.
            int headerLength = 2 + 2 * serviceCount;
            if (reply.Length < headerLength)
              return StatusCode.IncorrectData;
            ushort[] offsets = new ushort[serviceCount];
            for (int index = 0; index < serviceCount; ++index)
              offsets[index] = binaryStream.UShort();
            for (int index = 0; index < offsets.Length; ++index)
            {
              int start = offsets[index];
              // Offsets 6 and 14 in a 20-byte reply give slices of 8 and 6 bytes.
              int end = index == offsets.Length - 1 ? reply.Length : offsets[index + 1];
              if (start < headerLength || end < start || end > reply.Length)
                return StatusCode.IncorrectData;
              int serviceLength = end - start;
              // The stream is read sequentially, so slices are taken one after another right
              // behind the header.
              MessageRouter serviceReply = new MessageRouter((ushort) serviceLength, binaryStream.Bytes(serviceLength));
              if (!pendingTags.Any())
              {
                Console.Out.WriteLine("Error: No tags left to read!");
                return StatusCode.IncorrectData;
              }
              if (serviceReply.Status == StatusCode.Success)
              {
                Tag tag = pendingTags.Dequeue();
                // A write reply carries no data; only a read reply holds the tag's value.
                StatusCode status = serviceReply.Service == MessageService.CipReadDataReply ? this.ReadTagFromData(tag, serviceReply) : StatusCode.Success;
                if (status != StatusCode.Success)
                  statusCode = status;
              }
              else
                Console.Out.WriteLine(string.Format("{0} reported status: {1} - {2}", serviceReply.Path, serviceReply.Status.ToString(), pendingTags.Dequeue()));
            }
          }
          else
          {
            statusCode = fromResponse.Status;
            Console.Out.WriteLine("Error: " + fromResponse.Status.ToString());
          }
        }
      }
      return statusCode;
    }

    /// <summary>
    /// A fragmented reply switches to ReadFragmentedTag; any other status, or a reply that is not a
    /// read reply, is returned with the tag left untouched.
    /// </summary>
    public StatusCode ReadTag(Tag tag)
    {
      MessageRouter router = MessageBuilder.BuildReadTag(tag, 1);
      SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(router, 1000);
      SendData sendData = new SendData();
      Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
      if (encapsulation == null)
        return StatusCode.IncorrectData;
      sendData.Read(encapsulation);
      MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
      if (fromResponse.Service == MessageService.CipReadDataReply)
      {
        if (fromResponse.Status == StatusCode.Success)
          return this.ReadTagFromData(tag, fromResponse);
        if (fromResponse.Status == StatusCode.FragmentedResponse)
          return this.ReadFragmentedTag(tag, 500);
      }
      return fromResponse.Status;
    }

    // A read reply's data starts with the two-byte type code, then the value.
    private StatusCode ReadTagFromData(Tag tag, MessageRouter router) => this.ReadTagsFromData(new Queue<Tag>(new Tag[1]
    {
      tag
    }), router.Data.Skip(2).ToArray());

    /// <summary>
    /// Decodes values back to back from one stream, each tag taking its type's Size() bytes in
    /// queue order. Bit index 255 stores the whole value; any other index stores whether that bit
    /// is set, e.g. word 10 with bit index 1 gives 10 &amp; 2 = 2, so true. An Unknown type stops
    /// decoding with Success, leaving that tag and later ones unchanged.
    /// </summary>
    private StatusCode ReadTagsFromData(Queue<Tag> tags, byte[] data)
    {
      BinaryStream binaryStream = new BinaryStream(new MemoryStream(data));
      while (tags.Any())
      {
        Tag tag = tags.Dequeue();
        if (tag.DataType == DataType.Unknown)
          return StatusCode.Success;
        ushort size = tag.DataType.Size();
        byte bitIndex = tag.BitIndex;
        if (bitIndex == byte.MaxValue)
        {
          object value = TagUtilities.Convert(tag.DataType, binaryStream.Bytes(size));
          tag.SetValue(value, false);
        }
        else
        {
          long word = Convert.ToInt64(TagUtilities.Convert(tag.DataType, binaryStream.Bytes(size)));
          tag.SetValue((word & (1 << bitIndex)) != 0L, false);
        }
      }
      return StatusCode.Success;
    }

    /// <summary>
    /// Repeats reads with the collected byte count as offset until a Success reply; replies of
    /// another service are skipped and the same offset is asked again. Only the first Size() bytes
    /// become the value.
    /// </summary>
    private StatusCode ReadFragmentedTag(Tag tag, ushort size)
    {
      List<byte> byteList = new List<byte>();
      StatusCode status = StatusCode.FragmentedResponse;
      while (status != StatusCode.Success)
      {
        SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(MessageBuilder.BuildReadFragmentedTag(tag, size, (uint) byteList.Count), 1000);
        SendData sendData = new SendData();
        Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
        if (encapsulation == null)
          return StatusCode.IncorrectData;
        sendData.Read(encapsulation);
        MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
        if (fromResponse.Service == MessageService.CipReadDataFragmentedReply)
        {
          byteList.AddRange(fromResponse.Data.ToArray());
          status = fromResponse.Status;
        }
      }
      BinaryStream binaryStream = new BinaryStream(new MemoryStream(byteList.ToArray()));
      ushort valueSize = tag.DataType.Size();
      object value = TagUtilities.Convert(tag.DataType, binaryStream.Bytes(valueSize));
      tag.SetValue(value, false);
      return status;
    }

    /// <summary>
    /// The reply status is returned whatever the reply service; only a failed write reply is
    /// logged.
    /// </summary>
    public StatusCode WriteTag(Tag tag)
    {
      if (tag.BitIndex != byte.MaxValue)
        return this.WriteBitTag(tag);
      MessageRouter router = MessageBuilder.BuildWriteTag(tag);
      SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(router, 1000);
      SendData sendData = new SendData();
      Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
      if (encapsulation == null)
        return StatusCode.IncorrectData;
      sendData.Read(encapsulation);
      MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
      if (fromResponse.Service == MessageService.CipWriteDataReply && fromResponse.Status != StatusCode.Success)
        Console.Out.WriteLine("Error: " + fromResponse.Status.ToString());
      return fromResponse.Status;
    }

    /// <summary>
    /// Requires a Bool tag holding a bool and a dotted name. Reads the tag named by the text before
    /// the first dot, sets or clears bit BitIndex and writes the word back; with bit index 3,
    /// setting turns 1 into 9 and clearing turns 9 into 1. A failed read stops before any write.
    /// </summary>
    private StatusCode WriteBitTag(Tag tag)
    {
      if (tag.DataType != DataType.Bool || !(tag.Value is bool) || !tag.Name.Contains("."))
        return StatusCode.IncorrectData;
      bool bitValue = (bool) tag.Value;
      Tag wordTag = new Tag(tag.Name.Split('.')[0], tag.DataType);
      StatusCode status = this.ReadTag(wordTag);
      if (status != StatusCode.Success)
        return status;
      int word = bitValue ? Convert.ToInt32(wordTag.Value) | 1 << tag.BitIndex : Convert.ToInt32(wordTag.Value) & ~(1 << tag.BitIndex);
      wordTag.Value = word;
      return this.WriteTag(wordTag);
    }

    /// <summary>
    /// The first request starts at 0 and each later one at the last instance id decoded, until a
    /// list reply reports Success. A null exchange or another reply service repeats the request.
    /// Each reply is parsed as back-to-back TagInstanceData records until its stream is empty.
    /// </summary>
    public List<TagInstanceData> ReadTagInstanceData(string program = null)
    {
      List<TagInstanceData> tagInstanceDataList = new List<TagInstanceData>();
      StatusCode status = StatusCode.FragmentedResponse;
      ushort lastInstanceId = 0;
      while (status != StatusCode.Success)
      {
        SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(InstanceBuilder.BuildGetInstance((ushort) (lastInstanceId != 0 ? (int) lastInstanceId++ : 0), program), 1000);
        SendData sendData = new SendData();
        Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
        if (encapsulation != null)
        {
          sendData.Read(encapsulation);
          MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
          if (fromResponse.Service == MessageService.GetInstanceAttributeListReply)
          {
            status = fromResponse.Status;
            BinaryStream binaryStream = new BinaryStream(new MemoryStream(fromResponse.Data.ToArray()));
            while (binaryStream.Available() > 0L)
            {
              TagInstanceData tagInstanceData = new TagInstanceData();
              tagInstanceData.Read(binaryStream);
              tagInstanceDataList.Add(tagInstanceData);
              lastInstanceId = (ushort) tagInstanceData.InstanceId;
            }
          }
        }
      }
      return tagInstanceDataList;
    }

    /// <summary>
    /// Returns null when there is no response, the reply is not an attribute list, or its status is
    /// not Success.
    /// </summary>
    public TagInstanceAttributes ReadAttributeData(ushort instance)
    {
      SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(InstanceBuilder.BuildGetAttributes(instance), 1000);
      SendData sendData = new SendData();
      Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
      if (encapsulation == null)
        return null;
      sendData.Read(encapsulation);
      MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
      if (fromResponse.Service == MessageService.GetAttributesListReply && fromResponse.Status == StatusCode.Success)
      {
        BinaryStream binaryStream = new BinaryStream(new MemoryStream(fromResponse.Data.ToArray()));
        TagInstanceAttributes instanceAttributes = new TagInstanceAttributes();
        instanceAttributes.Read(binaryStream);
        return instanceAttributes;
      }
      return null;
    }

    /// <summary>
    /// Collects chunks until a read reply reports Success, then parses them as a template with
    /// memberCount members; no response returns null. Each chunk moves the offset by its length
    /// plus one, so a 200-byte chunk raises it by 201.
    /// </summary>
    public TagTemplateData ReadTemplateData(
      ushort instance,
      ushort size,
      ushort memberCount)
    {
      StatusCode status = StatusCode.FragmentedResponse;
      uint offset = 0;
      List<byte> byteList = new List<byte>();
      while (status != StatusCode.Success)
      {
        SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(InstanceBuilder.BuildGetTemplate(instance, size, offset), 1000);
        SendData sendData = new SendData();
        Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
        if (encapsulation == null)
          return null;
        sendData.Read(encapsulation);
        MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
        if (fromResponse.Service == MessageService.CipReadDataReply)
        {
          status = fromResponse.Status;
          byte[] chunk = fromResponse.Data.ToArray();
          offset += (uint) (chunk.Length + 1);
          byteList.AddRange(chunk);
        }
      }
      BinaryStream binaryStream = new BinaryStream(new MemoryStream(byteList.ToArray()));
      TagTemplateData tagTemplateData = new TagTemplateData(memberCount);
      tagTemplateData.Read(binaryStream);
      return tagTemplateData;
    }
  }
}
