using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Outlook
{
    /// <summary>
    /// Outlook's Attachment interface: the attachment that Attachments.Add returns. LogForm calls none of its members.
    /// </summary>
    [ComImport()]
    [Guid("00063007-0000-0000-C000-000000000046")]
    public interface Attachment
    {
    }
}
