using System; using System.Diagnostics;
class N { static void Main() {
  Console.WriteLine(Process.GetProcessesByName("VALVIVEXBackup").Length);
  foreach (var p in Process.GetProcesses()) if (p.Id.ToString() == System.IO.File.ReadAllText("/tmp/t3exp/bpid").Trim()) Console.WriteLine("name=" + p.ProcessName);
}}
