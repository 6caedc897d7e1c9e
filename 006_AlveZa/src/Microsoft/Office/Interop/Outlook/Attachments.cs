/*
 * Declares Outlook's attachment collection as a COM interface so it can be enumerated and new
 * attachments can be added. Add marshals every argument as a VARIANT and returns the new
 * Attachment as a COM interface pointer.
 */
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Outlook
{
    /// <summary>
    /// Outlook's Attachments interface (Guid as Outlook's). DefaultMember names Item as the
    /// default member.
    /// </summary>
    [ComImport()]
    [Guid("0006303C-0000-0000-C000-000000000046")]
    [DefaultMember("Item")]
    public interface Attachments : IEnumerable
    {
        /// <summary>
        /// Only Source is required. Because Type, Position and DisplayName are marked Optional, C#
        /// passes Type.Missing for any of them the caller leaves out.
        /// </summary>
        [DispId(101)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Attachment Add([In][MarshalAs(UnmanagedType.Struct)] object Source, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Type, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Position, [In][Optional][MarshalAs(UnmanagedType.Struct)] object DisplayName);
    }
}
