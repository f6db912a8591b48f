// Example: writes one scanned contact with TempRecord and prints its ContactId.
// Usage: mono Ixdavel.Example.exe SERVER DATABASE TABLE [Field=value ...], each Field one of
// TempRecord's fields (NameFirst, Email, ...); a field not given is written as NULL.
using System;
using Ixdavel;

static class Program
{
	static void Main (string[] args)
	{
		TempRecord record = new TempRecord ();
		for (int index = 3; index < args.Length; index++)
		{
			string[] pair = args[index].Split (new[] { '=' }, 2);
			typeof (TempRecord).GetField (pair[0]).SetValue (record, pair[1]);
		}
		record.Write (args[0], args[1], args[2]);
		Console.WriteLine (record.ContactId);
	}
}
