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

    public TagController (DeviceConnection connection)
    {
      if (!ApplicationLicenseProvider.IsLicenseActive())
        throw new LicenseException(this.GetType(), (object) "License invalid!");
      this.Connection = connection;
    }

    public async Task<TagListData> GetTagListData() => await TagListData.CacheData(this);

    public StatusCode ReadTags(IList<Tag> tags)
    {
      if (!tags.Any<Tag>())
        return StatusCode.Success;
      List<Tag> list = tags.Where<Tag>((Func<Tag, bool>) (tag => tag.TagPath.ArrayValue != null)).ToList<Tag>();
      StatusCode statusCode1 = StatusCode.Success;
      if (list.Count > 0)
        statusCode1 = this.ReadArrayTags((IList<Tag>) list);
      StatusCode statusCode2 = StatusCode.Success;
      List<Tag> tags1 = tags.Except<Tag>((IEnumerable<Tag>) list).ToList<Tag>();
      if (tags1.Count > 0)
        statusCode2 = this.SendMultiServiceMessages((IEnumerable<Tag>) tags1, MultiServiceBuilder.BuildMultiReadTagServices((IList<Tag>) tags1));
      if (statusCode1 != StatusCode.Success)
        return statusCode1;
      return statusCode2 != StatusCode.Success ? statusCode2 : StatusCode.Success;
    }

    public StatusCode ReadArrayTags(IList<Tag> tags)
    {
      StatusCode result = StatusCode.Success;
      try
      {
        foreach (IGrouping<string, Tag> source in tags.GroupBy<Tag, string>((Func<Tag, string>) (tag => tag.TagPath.ArrayPrefix)))
        {
          List<Tag> list = source.OrderBy<Tag, object>((Func<Tag, object>) (t => t.TagPath.ArrayValue.Value)).ToList<Tag>();
          Tag tag1 = list.FirstOrDefault<Tag>();
          Tag tag2 = list.LastOrDefault<Tag>();
          DataType dataType = DataType.Unknown;
          if (tag1 != null && tag2 != null)
          {
            int num1 = (int) tag1.TagPath.ArrayValue.Value;
            int num2 = (int) tag2.TagPath.ArrayValue.Value - num1 + 1;
            StatusCode service = StatusCode.FragmentedResponse;
            List<byte> byteList = new List<byte>();
            while (service == StatusCode.FragmentedResponse)
            {
              SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(MessageBuilder.BuildReadFragmentedTag(tag1, Convert.ToUInt16(num2), Convert.ToUInt16(byteList.Count)), 1000);
              SendData sendData = new SendData();
              Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
              if (encapsulation == null)
                return StatusCode.IncorrectData;
              sendData.Read(encapsulation);
              MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
              if (dataType == DataType.Unknown)
                dataType = (DataType) BitConverter.ToUInt16(((IEnumerable<byte>) fromResponse.Data).Take<byte>(2).ToArray<byte>(), 0);
              byteList.AddRange(((IEnumerable<byte>) fromResponse.Data).Skip<byte>(2));
              service = fromResponse.Status;
            }
            this.ReadTagsFromData(new Queue<Tag>((IEnumerable<Tag>) list), byteList.ToArray());
            if (service != StatusCode.Success)
              result = service;
          }
        }
      }
      catch (Exception ex)
      {
        return StatusCode.IncorrectData;
      }
      return result;
    }

    public StatusCode WriteTags(IList<Tag> tags)
    {
      Tag[] array1 = ((IEnumerable<Tag>) tags).Where<Tag>((Func<Tag, bool>) (tag => tag.BitIndex < byte.MaxValue)).ToArray<Tag>();
      foreach (Tag tag in array1)
        this.WriteTag(tag);
      Tag[] array2 = ((IEnumerable<Tag>) tags).Except<Tag>((IEnumerable<Tag>) array1).ToArray<Tag>();
      MessageRouter[] array3 = MultiServiceBuilder.BuildMultiWriteTagServices((IEnumerable<Tag>) array2).ToArray<MessageRouter>();
      return this.SendMultiServiceMessages((IEnumerable<Tag>) array2, (IEnumerable<MessageRouter>) array3);
    }

    private StatusCode SendMultiServiceMessages(
      IEnumerable<Tag> tags,
      IEnumerable<MessageRouter> routers)
    {
      Queue<Tag> tags1 = new Queue<Tag>(tags);
      StatusCode statusCode = StatusCode.Success;
      foreach (MessageRouter router in (IEnumerable<MessageRouter>) (routers as MessageRouter[] ?? routers.ToArray<MessageRouter>()))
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
          if (fromResponse.Status == StatusCode.Success || fromResponse.Status == StatusCode.EmbeddedServiceError)
          {
            byte[] array = ((IEnumerable<byte>) fromResponse.Data).ToArray<byte>();
            if (array.Length < 2)
              return StatusCode.IncorrectData;
            BinaryStream binaryStream = new BinaryStream((Stream) new MemoryStream(array));
            ushort num1 = binaryStream.UShort();
            int headerLength = 2 + 2 * (int) num1;
            if (array.Length < headerLength)
              return StatusCode.IncorrectData;
            ushort[] numArray = new ushort[(int) num1];
            for (int index = 0; index < (int) num1; ++index)
              numArray[index] = binaryStream.UShort();
            for (int index = 0; index < numArray.Length; ++index)
            {
              int start = (int) numArray[index];
              int end = index == numArray.Length - 1 ? array.Length : (int) numArray[index + 1];
              if (start < headerLength || end < start || end > array.Length)
                return StatusCode.IncorrectData;
              int num2 = end - start;
              MessageRouter packet1 = new MessageRouter((ushort) num2, binaryStream.Bytes(num2));
              if (!tags1.Any<Tag>())
              {
                Console.Out.WriteLine("Error: No tags left to read!");
                return StatusCode.IncorrectData;
              }
              if (packet1.Status == StatusCode.Success)
              {
                Tag tag = tags1.Dequeue();
                StatusCode status = this.ReadTagFromData(tag, packet1);
                if (status != StatusCode.Success)
                  statusCode = status;
              }
              else
                Console.Out.WriteLine(string.Format("{0} reported status: {1} - {2}", (object) packet1.Path, (object) packet1.Status.ToString(), (object) tags1.Dequeue()));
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
          return this.ReadFragmentedTag(tag, (ushort) 500);
      }
      return fromResponse.Status;
    }

    private StatusCode ReadTagFromData(Tag tag, MessageRouter router) => this.ReadTagsFromData(new Queue<Tag>((IEnumerable<Tag>) new Tag[1]
    {
      tag
    }), ((IEnumerable<byte>) router.Data).ToArray<byte>());

    private StatusCode ReadTagsFromData(Queue<Tag> tags, byte[] data)
    {
      BinaryStream binaryStream = new BinaryStream((Stream) new MemoryStream(data));
      while (tags.Any<Tag>())
      {
        Tag tag = tags.Dequeue();
        if ((int) tag.DataType == 0)
          return StatusCode.Success;
        ushort bytes = tag.DataType.Size();
        byte bitIndex = tag.BitIndex;
        if (bitIndex == byte.MaxValue)
        {
          object obj = TagUtilities.Convert(tag.DataType, binaryStream.Bytes((int) bytes));
          tag.SetValue(obj, false);
        }
        else
        {
          long int64 = Convert.ToInt64(TagUtilities.Convert(tag.DataType, binaryStream.Bytes((int) bytes)));
          tag.SetValue((object) ((int64 & (long) (1 << (int) bitIndex)) != 0L), false);
        }
      }
      return StatusCode.Success;
    }

    private StatusCode ReadFragmentedTag(Tag tag, ushort size)
    {
      List<byte> byteList = new List<byte>();
      StatusCode status1 = StatusCode.FragmentedResponse;
      while ((uint) status1 > 0U)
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
          byteList.AddRange((IEnumerable<byte>) ((IEnumerable<byte>) fromResponse.Data).ToArray<byte>());
          status1 = fromResponse.Status;
        }
      }
      BinaryStream binaryStream = new BinaryStream((Stream) new MemoryStream(byteList.ToArray()));
      ushort size1 = tag.DataType.Size();
      object status2 = TagUtilities.Convert(tag.DataType, (IEnumerable<byte>) binaryStream.Bytes((int) size1));
      tag.SetValue(status2, false);
      return status1;
    }

    public StatusCode WriteTag(Tag tag)
    {
      if ((int) tag.BitIndex != (int) byte.MaxValue)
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

    private StatusCode WriteBitTag(Tag tag)
    {
      if (tag.DataType != DataType.Bool || !(tag.Value is bool) || !tag.Name.Contains("."))
        return StatusCode.IncorrectData;
      bool flag = (bool) tag.Value;
      Tag tag1 = new Tag(tag.Name.Split('.')[0], tag.DataType);
      StatusCode status = this.ReadTag(tag1);
      if (status != StatusCode.Success)
        return status;
      int num = flag ? Convert.ToInt32(tag1.Value) | 1 << (int) tag.BitIndex : Convert.ToInt32(tag1.Value) & ~(1 << (int) tag.BitIndex);
      tag1.Value = (object) num;
      return this.WriteTag(tag1);
    }

    public List<TagInstanceData> ReadTagInstanceData(string program = null)
    {
      List<TagInstanceData> tagInstanceDataList = new List<TagInstanceData>();
      StatusCode status = StatusCode.FragmentedResponse;
      ushort num1 = 0;
      while ((uint) status > 0U)
      {
        SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(InstanceBuilder.BuildGetInstance((ushort) (num1 != (ushort) 0 ? (int) num1++ : 0), program), 1000);
        SendData sendData = new SendData();
        Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
        if (encapsulation != null)
        {
          sendData.Read(encapsulation);
          MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
          if (fromResponse.Service == MessageService.GetInstanceAttributeListReply)
          {
            status = fromResponse.Status;
            BinaryStream binaryStream = new BinaryStream((Stream) new MemoryStream(((IEnumerable<byte>) fromResponse.Data).ToArray<byte>()));
            while (binaryStream.Available() > 0L)
            {
              TagInstanceData tagInstanceData = new TagInstanceData();
              tagInstanceData.Read(binaryStream);
              tagInstanceDataList.Add(tagInstanceData);
              num1 = (ushort) tagInstanceData.InstanceId;
            }
          }
        }
      }
      return tagInstanceDataList;
    }

    public TagInstanceAttributes ReadAttributeData(ushort instance)
    {
      SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(InstanceBuilder.BuildGetAttributes(instance), 1000);
      SendData sendData = new SendData();
      Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
      if (encapsulation == null)
        return (TagInstanceAttributes) null;
      sendData.Read(encapsulation);
      MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
      if (fromResponse.Service == MessageService.GetAttributesListReply && fromResponse.Status == StatusCode.Success)
      {
        BinaryStream binaryStream = new BinaryStream((Stream) new MemoryStream(((IEnumerable<byte>) fromResponse.Data).ToArray<byte>()));
        TagInstanceAttributes instanceAttributes = new TagInstanceAttributes();
        instanceAttributes.Read(binaryStream);
        return instanceAttributes;
      }
      return (TagInstanceAttributes) null;
    }

    public TagTemplateData ReadTemplateData(
      ushort instance,
      ushort size,
      ushort memberCount)
    {
      StatusCode status1 = StatusCode.FragmentedResponse;
      uint offset = 0;
      List<byte> byteList = new List<byte>();
      while ((uint) status1 > 0U)
      {
        SendData packet = EncapsulationBuilder.BuildUnconnectedSendRequest(InstanceBuilder.BuildGetTemplate(instance, size, offset), 1000);
        SendData sendData = new SendData();
        Encapsulation encapsulation = this.Connection.ExchangePacket(packet);
        if (encapsulation == null)
          return (TagTemplateData) null;
        sendData.Read(encapsulation);
        MessageRouter fromResponse = MessageBuilder.BuildFromResponse(sendData);
        if (fromResponse.Service == MessageService.CipReadDataReply)
        {
          status1 = fromResponse.Status;
          byte[] array = ((IEnumerable<byte>) fromResponse.Data).ToArray<byte>();
          offset += (uint) (array.Length + 1);
          byteList.AddRange((IEnumerable<byte>) array);
        }
      }
      BinaryStream binaryStream = new BinaryStream((Stream) new MemoryStream(byteList.ToArray()));
      TagTemplateData tagTemplateData = new TagTemplateData(memberCount);
      tagTemplateData.Read(binaryStream);
      return tagTemplateData;
    }
  }
}
