/*
 * Sends a mail through Simple MAPI. Recipient addresses and attachment paths are collected in two
 * lists. SendMailPopup then copies them into unmanaged arrays of native structs and calls
 * MAPISendMail with logon UI and dialog flags. Whatever the outcome, the unmanaged blocks are
 * freed and both lists are emptied, so each send uses up what was collected before it. Any
 * exception raised while sending is logged and returned as MAPI_E_FAILURE.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Brivelin.PrilaZo.Win32 {
	/// <summary>
	/// A mail through the Windows Simple MAPI (MAPI32.DLL): recipients and attachments are
	/// collected, then MAPISendMail opens the mail program's window with them. Where no MAPI
	/// library is found (not Windows) the send fails with MAPI_E_FAILURE, logged.
	/// </summary>
	public class MAPI {
		private const int MAPI_LOGON_UI = 0x00000001;
		private const int MAPI_DIALOG = 0x00000008;
		private const int MAPI_TO = 1;
		private const int MAPI_E_FAILURE = 2;

		private readonly List<MapiRecipDesc> recipients = new List<MapiRecipDesc>();
		private readonly List<string> attachments = new List<string>();

		/// <summary>
		/// A null or empty address returns false and adds nothing; the address is stored in name,
		/// while address stays null.
		/// </summary>
		public bool AddRecipientTo(string email) {
			if (string.IsNullOrEmpty(email))
				return false;
			MapiRecipDesc recipient = new MapiRecipDesc();
			recipient.recipClass = MAPI_TO;
			recipient.name = email;
			recipients.Add(recipient);
			return true;
		}

		/// <summary>
		/// No check is made here: the path is queued as given, and the method always returns true.
		/// </summary>
		public bool AddAttachment(string strAttachmentFileName) {
			attachments.Add(strAttachmentFileName);
			return true;
		}

		/// <summary>
		/// Opens the mail window with subject and body; returns MAPI's result (0 for success).
		/// </summary>
		public int SendMailPopup(string strSubject, string strBody) {
			return SendMail(strSubject, strBody, MAPI_LOGON_UI | MAPI_DIALOG);
		}

		/// <summary>
		/// The how argument holds MAPI flag bits; the only caller passes MAPI_LOGON_UI and
		/// MAPI_DIALOG, which gives the value 9.
		/// </summary>
		private int SendMail(string strSubject, string strBody, int how) {
			MapiMessage msg = new MapiMessage();
			msg.subject = strSubject;
			msg.noteText = strBody;
			// Every AllocHGlobal is recorded here, so the finally block frees the blocks even when
			// a later step throws.
			List<IntPtr> blocks = new List<IntPtr>();
			try {
				msg.recips = Block(recipients, blocks);
				msg.recipCount = recipients.Count;
				List<MapiFileDesc> files = new List<MapiFileDesc>();
				foreach (string file in attachments) {
					MapiFileDesc desc = new MapiFileDesc();
					// A position of -1 tells MAPI not to place the attachment at a character
					// offset within the body.
					desc.position = -1;
					desc.path = file;
					desc.name = Path.GetFileName(file);
					files.Add(desc);
				}
				msg.files = Block(files, blocks);
				msg.fileCount = files.Count;
				// MapiMessage is a class, so P/Invoke passes a pointer to a marshalled copy; a
				// return of 0 means success.
				return MAPISendMail(IntPtr.Zero, IntPtr.Zero, msg, how, 0);
			} catch (Exception ex) {
				// DllNotFoundException / EntryPointNotFoundException: no Simple MAPI here
				Logging.Log(this, "SendMail", ex, LoggingType.Error);
				return MAPI_E_FAILURE;
			} finally {
				foreach (IntPtr block in blocks)
					Marshal.FreeHGlobal(block);
				// The lists are cleared even after a failure, so the recipients and attachments
				// must be added again before a retry.
				recipients.Clear();
				attachments.Clear();
			}
		}

		/// <summary>
		/// An empty list gives IntPtr.Zero with a count of 0. Otherwise one contiguous block is
		/// allocated: with a struct size of 24 bytes, three items take 72 bytes, placed at offsets
		/// 0, 24 and 48.
		/// </summary>
		private static IntPtr Block<T>(List<T> items, List<IntPtr> blocks) {
			if (items.Count == 0)
				return IntPtr.Zero;
			int size = Marshal.SizeOf(typeof(T));
			IntPtr block = Marshal.AllocHGlobal(items.Count * size);
			blocks.Add(block);
			for (int i = 0; i < items.Count; i++)
				Marshal.StructureToPtr(items[i], new IntPtr(block.ToInt64() + i * size), false);
			return block;
		}

		[DllImport("MAPI32.DLL")]
		private static extern int MAPISendMail(IntPtr sess, IntPtr hwnd, MapiMessage message, int flg, int rsv);

		/// <summary>
		/// The field order must match the native message struct, and the strings are marshalled as
		/// ANSI.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
		private class MapiMessage {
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
		private struct MapiFileDesc {
			public int reserved;
			public int flags;
			public int position;
			public string path;
			public string name;
			public IntPtr type;
		}

		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Ansi)]
		private struct MapiRecipDesc {
			public int reserved;
			public int recipClass;
			public string name;
			public string address;
			public int eIDSize;
			public IntPtr entryID;
		}
	}
}
