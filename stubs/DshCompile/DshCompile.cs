// Stand-in for the engine's DshCompile.exe, which DshTool's compile window starts and cannot be had
// here. Usage: DshCompile <definition file> <log file> <end-flag file>.
// It checks the equipment-definition file in the engine stand-in's format (stubs/native/gem: one
// item a line, "KIND ID fields...", '#' comments), writes one log line per line it cannot read,
// then writes the end-flag file whose first line is the result: the number of such lines.
using System;
using System.IO;

static class DshCompile
{
	static readonly string[] KINDS = { "V", "SV", "DV", "EC", "CE", "RP", "AL", "CAR", "RCP", "PP", "FPP", "SUBST", "PRJ", "CJ", "TR", "LIMIT", "SPOOL" };

	static int Main(string[] args)
	{
		if (args.Length < 3)
		{
			Console.Error.WriteLine("usage: DshCompile <file> <log file> <end-flag file>");
			return 2;
		}
		File.Delete(args[2]);
		int errors = 0;
		using (StreamWriter log = new StreamWriter(args[1]))
		{
			log.WriteLine("compile " + args[0]);
			string[] lines = File.ReadAllLines(args[0]);
			for (int i = 0; i < lines.Length; i++)
			{
				string line = lines[i].Trim();
				if (line == "" || line.StartsWith("#"))
				{
					continue;
				}
				string[] tok = line.Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
				if (tok.Length < 2 || Array.IndexOf(KINDS, tok[0]) < 0)
				{
					log.WriteLine("line " + (i + 1) + ": cannot read: " + line);
					errors++;
				}
			}
			log.WriteLine("errors = " + errors);
		}
		File.WriteAllText(args[2], errors + Environment.NewLine);
		return 0;
	}
}
