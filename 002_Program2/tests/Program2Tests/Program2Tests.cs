/*
 * Runs Program2.exe in a fresh temporary folder with one typed path on standard input. The tests
 * check that it writes that path to p.txt and then starts Program1.exe from the same folder. Run
 * copies the program and PABCSystem.dll into the folder, launches them under the current runtime
 * host and collects both output streams. NewFolder gives each test its own randomly named folder,
 * so files written by one test never meet another's.
 */
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using Xunit;

public class Program2Tests
{
  /// <summary>
  /// The path holds backslashes and a space, and p.txt must keep them exactly.
  /// </summary>
  const string Typed = @"C:\maps\Castle Walls.bmp";

  // Runs Program2.exe from a folder of its own, as "mono Program2.exe" there, with one typed line.
  static (Process, string, string) Run(string folder)
  {
    string bin = Path.GetDirectoryName(typeof(Program2.Program).Assembly.Location);
    foreach (string f in new[] { "Program2.exe", "PABCSystem.dll" }) File.Copy(Path.Combine(bin, f), Path.Combine(folder, f));
    var psi = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, "Program2.exe")
    {
      WorkingDirectory = folder,
      UseShellExecute = false,
      RedirectStandardInput = true,
      RedirectStandardOutput = true,
      RedirectStandardError = true,
      StandardOutputEncoding = Encoding.UTF8,
    };
    Process p = Process.Start(psi);
    p.StandardInput.WriteLine(Typed);
    p.StandardInput.Close();
    string output = p.StandardOutput.ReadToEnd(), errors = p.StandardError.ReadToEnd();
    Assert.True(p.WaitForExit(30000));
    return (p, output, errors);
  }

  static string NewFolder()
  {
    string folder = Path.Combine(Path.GetTempPath(), "p2-" + Path.GetRandomFileName());
    Directory.CreateDirectory(folder);
    return folder;
  }

  [Fact]
  public void P1_WritesThePathToPTxtThenStartsProgram1FromItsFolder()
  {
    string folder = NewFolder();
    // Program1.exe stands in as a script that leaves a mark where it was started.
    File.WriteAllText(Path.Combine(folder, "Program1.exe"), "#!/bin/sh\npwd > started.txt\n");
    // chmod +x makes the script runnable; its pwd line records the folder it was started in.
    Process.Start("chmod", "+x \"" + Path.Combine(folder, "Program1.exe") + "\"").WaitForExit();
    var (p, output, _) = Run(folder);
    Assert.Equal(0, p.ExitCode);
    Assert.Contains("Введите путь к файлу. Например: Castles.bmp.", output);
    Assert.Equal(Typed, File.ReadAllText(Path.Combine(folder, "p.txt")));
    string mark = Path.Combine(folder, "started.txt");
    // Program1 is started without waiting, so the mark is polled up to 100 times at 100 ms, about
    // 10 seconds.
    for (int i = 0; i < 100 && !File.Exists(mark); i++) Thread.Sleep(100);
    // GetFullPath gives the absolute form that pwd prints, and Trim drops its trailing newline.
    Assert.Equal(Path.GetFullPath(folder), File.ReadAllText(mark).Trim());
  }

  [Fact]
  public void P1_PTxtIsClosedBeforeTheStartSoItStaysWhenProgram1IsMissing()
  {
    string folder = NewFolder();
    // With no Program1.exe the start fails and the process exits non-zero, naming it on stderr.
    // p.txt must still hold the full path, so it was written and closed before the start.
    var (p, _, errors) = Run(folder);
    Assert.NotEqual(0, p.ExitCode);
    Assert.Contains("Program1.exe", errors);
    Assert.Equal(Typed, File.ReadAllText(Path.Combine(folder, "p.txt")));
  }
}
