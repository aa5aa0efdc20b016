// Stand-in for the Symbol SDK's Symbol.Barcode.ReaderData: the buffer a read fills.
using System;

namespace Symbol.Barcode
{
	public enum ReaderDataTypes
	{
		Text
	}

	public enum ReaderDataLengths
	{
		MaximumLabel
	}

	public class ReaderData : IDisposable
	{
		public ReaderData(ReaderDataTypes type, ReaderDataLengths length)
		{
		}

		public Results Result { get; internal set; }

		public string Text { get; internal set; }

		public bool IsPending { get; internal set; }

		public void Dispose()
		{
		}
	}
}
