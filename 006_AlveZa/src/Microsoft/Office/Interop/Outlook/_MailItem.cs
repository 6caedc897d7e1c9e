/*
 * Declares the part of Outlook's mail item COM interface that the program uses: showing the item,
 * reading and writing its subject, body and body format, and reaching its attachment collection.
 * Every member has no managed body; MethodImpl with InternalCall and the Runtime code type leaves
 * the call to the runtime's COM interop, and DispId tags each member with its dispatch id. The
 * strings are marshaled as BSTRs in both directions.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Outlook
{
    /// <summary>
    /// Outlook's _MailItem interface (Guid as Outlook's), implemented by the Outlook stand-in.
    /// </summary>
    [ComImport()]
    [Guid("00063034-0000-0000-C000-000000000046")]
    public interface _MailItem
    {
        /// <summary>
        /// Modal is optional, so leaving it out passes Type.Missing to the COM call.
        /// </summary>
        [DispId(61606)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Display([Optional][In][MarshalAs(UnmanagedType.Struct)] object Modal);

        /// <summary>
        /// The property and both of its accessors carry the same DispId.
        /// </summary>
        [DispId(64073)]
        OlBodyFormat BodyFormat
        {
            [DispId(64073)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
            [DispId(64073)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [param: In]
            set;
        }

        [DispId(37120)]
        string Body
        {
            [DispId(37120)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(37120)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The property has a getter only, so the collection can be read and added to but not
        /// replaced.
        /// </summary>
        [DispId(63509)]
        Attachments Attachments
        {
            [DispId(63509)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(55)]
        string Subject
        {
            [DispId(55)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(55)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
    }
}
