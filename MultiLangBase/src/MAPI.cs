/*
 * Recipients and attachments collect in two lists that SendMailPopup reads. It copies them with
 * ToArray into unmanaged arrays of MAPI descriptors, points the message at those arrays, calls
 * MAPISendMail, and releases the arrays with Free in a finally block, so they are freed even when
 * the call throws. The lists are never cleared, so a later SendMailPopup on the same object sends
 * to the same recipients and attachments again.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace MultiLangBase
{
    /// <summary>
    /// Sends a mail through the system's Simple MAPI mail client: recipients and attachments are
    /// collected first, then SendMailPopup opens the client's compose window. A failure (no mail
    /// client, MAPI error) throws, so callers report it; the user cancelling is no failure.
    /// </summary>
    public class MAPI
    {
        /// <summary>
        /// MAPI_LOGON_UI lets the client ask the user to log on if needed, and MAPI_DIALOG opens
        /// the compose window instead of sending at once.
        /// </summary>
        private const int MAPI_LOGON_UI = 0x1;
        private const int MAPI_DIALOG = 0x8;
        private const int SUCCESS_SUCCESS = 0;
        private const int MAPI_USER_ABORT = 1;
        private const int MAPI_TO = 1;

        private readonly List<string> _recipientsTo = new List<string>();
        private readonly List<string> _attachments = new List<string>();

        public void AddRecipientTo(string email)
        {
            _recipientsTo.Add(email);
        }

        public void AddAttachment(string fileName)
        {
            _attachments.Add(fileName);
        }

        public void SendMailPopup(string subject, string body)
        {
            MapiMessage msg = new MapiMessage { subject = subject, noteText = body };
            IntPtr recips = IntPtr.Zero, files = IntPtr.Zero;
            try
            {
                // The "SMTP:" prefix makes the client treat the text as an SMTP address. A
                // position of -1 keeps an attachment out of the body text.
                recips = ToArray(_recipientsTo, a => new MapiRecipDesc { recipClass = MAPI_TO, name = a, address = "SMTP:" + a });
                files = ToArray(_attachments, f => new MapiFileDesc { position = -1, path = f, name = Path.GetFileName(f) });
                msg.recipCount = _recipientsTo.Count;
                msg.recips = recips;
                msg.fileCount = _attachments.Count;
                msg.files = files;
                // A zero session and a zero window handle mean the call runs with no open MAPI
                // session and no parent window.
                int result = MAPISendMail(IntPtr.Zero, IntPtr.Zero, msg, MAPI_LOGON_UI | MAPI_DIALOG, 0);
                if (result != SUCCESS_SUCCESS && result != MAPI_USER_ABORT)
                {
                    throw new InvalidOperationException("The mail could not be sent (MAPI error " + result + ").");
                }
            }
            finally
            {
                // The counts passed here must equal the element counts ToArray wrote, so each
                // string it allocated is destroyed.
                Free<MapiRecipDesc>(recips, _recipientsTo.Count);
                Free<MapiFileDesc>(files, _attachments.Count);
            }
        }

        private static IntPtr ToArray<T>(List<string> items, Func<string, T> make)
        {
            if (items.Count == 0)
            {
                return IntPtr.Zero;
            }
            // Items are packed one after another: with two items of size s, the block has 2*s
            // bytes and item 1 starts at block + s.
            int size = Marshal.SizeOf(typeof(T));
            IntPtr block = Marshal.AllocHGlobal(size * items.Count);
            for (int i = 0; i < items.Count; i++)
            {
                // fDeleteOld is false because the block is freshly allocated and holds no earlier
                // strings to free.
                Marshal.StructureToPtr(make(items[i]), new IntPtr(block.ToInt64() + i * size), false);
            }
            return block;
        }

        private static void Free<T>(IntPtr block, int count)
        {
            if (block == IntPtr.Zero)
            {
                return;
            }
            int size = Marshal.SizeOf(typeof(T));
            for (int i = 0; i < count; i++)
            {
                // DestroyStructure frees the ANSI strings that StructureToPtr allocated for each
                // item, before the block itself is released.
                Marshal.DestroyStructure(new IntPtr(block.ToInt64() + i * size), typeof(T));
            }
            Marshal.FreeHGlobal(block);
        }

        [DllImport("MAPI32.DLL", CharSet = CharSet.Ansi)]
        private static extern int MAPISendMail(IntPtr session, IntPtr hwnd, MapiMessage message, int flags, int reserved);

        /// <summary>
        /// The field order must match the native Simple MAPI layout. Because MapiMessage is a
        /// class, it is passed to MAPISendMail as a pointer.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        private class MapiMessage
        {
            public int reserved;
            public string subject;
            public string noteText;
            public string messageType;
            public string dateReceived;
            public string conversationID;
            public int flags;
            public IntPtr originator;
            public int recipCount;
            public IntPtr recips;
            public int fileCount;
            public IntPtr files;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        private struct MapiRecipDesc
        {
            public int reserved;
            public int recipClass;
            public string name;
            public string address;
            public int eIDSize;
            public IntPtr entryID;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
        private struct MapiFileDesc
        {
            public int reserved;
            public int flags;
            public int position;
            public string path;
            public string name;
            public IntPtr type;
        }
    }
}
