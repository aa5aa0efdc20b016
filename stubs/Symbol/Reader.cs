// Stand-in for the Symbol SDK's Symbol.Barcode.Reader: no scan engine is attached; a submitted read
// completes only through Scan, called by a test.
using System;
using System.Collections.Generic;

namespace Symbol.Barcode
{
	public class Reader : IDisposable
	{
		private ReaderActions actions;
		internal bool Enabled;
		internal Queue<ReaderData> Pending = new Queue<ReaderData>();
		internal Queue<ReaderData> Completed = new Queue<ReaderData>();

		public event EventHandler ReadNotify;

		public Reader()
		{
			actions = new ReaderActions(this);
		}

		public ReaderActions Actions
		{
			get { return actions; }
		}

		/// <summary>
		/// Returns the oldest completed read, or null when none is waiting.
		/// </summary>
		public ReaderData GetNextReaderData()
		{
			return Completed.Count > 0 ? Completed.Dequeue() : null;
		}

		/// <summary>
		/// Completes the oldest pending read with the text and raises ReadNotify; does nothing while the
		/// reader is disabled or no read is pending.
		/// </summary>
		public void Scan(string text)
		{
			if (!Enabled || Pending.Count == 0)
				return;
			ReaderData data = Pending.Dequeue();
			data.Text = text;
			data.Result = Results.SUCCESS;
			data.IsPending = false;
			Completed.Enqueue(data);
			if (ReadNotify != null)
				ReadNotify(this, EventArgs.Empty);
		}

		public void Dispose()
		{
			actions.Flush();
			Enabled = false;
		}
	}

	/// <summary>
	/// The reader's Actions: enable it, submit a read, drop pending and unread reads.
	/// </summary>
	public class ReaderActions
	{
		private Reader reader;

		internal ReaderActions(Reader reader)
		{
			this.reader = reader;
		}

		public void Enable()
		{
			reader.Enabled = true;
		}

		public void Read(ReaderData data)
		{
			data.IsPending = true;
			reader.Pending.Enqueue(data);
		}

		public void Flush()
		{
			foreach (ReaderData data in reader.Pending)
				data.IsPending = false;
			reader.Pending.Clear();
			reader.Completed.Clear();
		}
	}
}
