using System; using System.Diagnostics;
class P { static void Main() { Console.WriteLine(Process.GetProcessesByName("VALVIVEXBackup").Length); } }
