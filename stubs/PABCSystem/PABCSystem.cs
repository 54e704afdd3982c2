// Stand-in for PascalABC.NET's run-time library (PABCSystem, PABCExtensions and the compiler's
// module helpers), which no package registry serves. It holds only the members this project's
// C# files call, each doing the work its callers expect: console and text-file I/O, files and
// folders, starting programs, timing, numbers and the string helpers of compiled Pascal code.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Text;
using System.Threading;

namespace PABCSystem
{
  /// <summary>A Pascal text file: Assign names it, Rewrite opens it for writing.</summary>
  public class Text
  {
    internal string name;
    internal StreamWriter writer;
  }

  /// <summary>Marks a class compiled from Pascal source.</summary>
  [AttributeUsage(AttributeTargets.All)]
  public sealed class SourceMarkerAttribute : Attribute { }

  /// <summary>The Debug unit's class; the project only names it.</summary>
  public static class Debug { }

  public static class PABCSystem
  {
    public static Dictionary<string, object> __CONFIG__ = new Dictionary<string, object>();
    public static bool IsConsoleApplication;
    static bool inited;
    static readonly Stopwatch clock = Stopwatch.StartNew();

    // The reader that Read, Readln, ReadString and ReadInteger take lines from (null: the
    // console), the reader the current line came from, that line and the position in it.
    static TextReader input, source;
    static string line;
    static int pos;

    /// <summary>
    /// Hands reading to another source, such as a window; null gives it back to the console.
    /// What is left of the line being read is dropped.
    /// </summary>
    internal static void SetInput(TextReader reader)
    {
      input = reader;
      line = null;
    }

    /// <summary>The current reader; a line begun on another reader is dropped.</summary>
    static TextReader Reader()
    {
      TextReader r = input ?? Console.In;
      if (r != source)
      {
        source = r;
        line = null;
      }
      return r;
    }

    public static void __InitModule__()
    {
      if (inited) return;
      inited = true;
      // Pascal programs print Cyrillic text; UTF-8 keeps it readable on any terminal locale.
      Console.OutputEncoding = new UTF8Encoding(false);
      Console.InputEncoding = new UTF8Encoding(false);
    }

    internal static void Flush()
    {
      Console.Out.Flush();
    }

    static string Str(object o) => Convert.ToString(o, CultureInfo.InvariantCulture);

    public static void Writeln(params object[] args)
    {
      foreach (object a in args) Console.Out.Write(Str(a));
      Console.Out.WriteLine();
    }

    static bool HaveLine()
    {
      TextReader r = Reader();
      if (line == null)
      {
        line = r.ReadLine();
        pos = 0;
      }
      return line != null;
    }

    /// <summary>Reads the rest of the current line; the line end stays for Readln.</summary>
    public static void Read(ref string s)
    {
      s = HaveLine() ? line.Substring(pos) : "";
      pos = line == null ? 0 : line.Length;
    }

    public static void Read(ref int i)
    {
      i = ReadInteger();
    }

    /// <summary>Skips the rest of the current line, or the next line when none is begun.</summary>
    public static void Readln()
    {
      TextReader r = Reader();
      if (line == null) r.ReadLine();
      line = null;
    }

    public static string ReadString()
    {
      string s = "";
      Read(ref s);
      Readln();
      return s;
    }

    /// <summary>Reads the next whitespace-separated word, across line ends, as an integer.</summary>
    public static int ReadInteger()
    {
      while (true)
      {
        if (!HaveLine()) throw new EndOfStreamException("Read past the end of the input");
        while (pos < line.Length && char.IsWhiteSpace(line[pos])) pos++;
        if (pos < line.Length) break;
        line = null;
      }
      int start = pos;
      while (pos < line.Length && !char.IsWhiteSpace(line[pos])) pos++;
      return int.Parse(line.Substring(start, pos - start), NumberStyles.Integer, CultureInfo.InvariantCulture);
    }

    public static void TextFileInit(ref Text f)
    {
      f = new Text();
    }

    public static void Assign(Text f, string name)
    {
      f.name = name;
    }

    public static void Rewrite(Text f)
    {
      f.writer = new StreamWriter(f.name, false, new UTF8Encoding(false));
    }

    public static void Write(Text f, params object[] args)
    {
      foreach (object a in args) f.writer.Write(Str(a));
    }

    public static void Close(Text f)
    {
      f.writer.Close();
      f.writer = null;
    }

    public static string ReadAllText(string path) => File.ReadAllText(path);

    public static void WriteAllText(string path, string s) => File.WriteAllText(path, s);

    public static bool FileExists(string path) => File.Exists(path);

    public static void MkDir(string path) => Directory.CreateDirectory(path);

    public static void RmDir(string path) => Directory.Delete(path);

    public static string GetCurrentDir() => Directory.GetCurrentDirectory();

    /// <summary>
    /// Starts the named program, found in the current folder first as Windows does (Mono runs a
    /// managed .exe under itself), and does not wait for it.
    /// </summary>
    public static void Exec(string name)
    {
      Process.Start(new ProcessStartInfo(File.Exists(name) ? Path.GetFullPath(name) : name) { UseShellExecute = false });
    }

    public static void Halt(int code)
    {
      Flush();
      Environment.Exit(code);
    }

    public static void Sleep(int ms) => Thread.Sleep(ms);

    /// <summary>Milliseconds since the program started.</summary>
    public static int Milliseconds() => (int)clock.ElapsedMilliseconds;

    /// <summary>Rounds half away from zero, as Pascal does.</summary>
    public static int Round(double x) => (int)Math.Round(x, MidpointRounding.AwayFromZero);

    public static int Trunc(double x) => (int)Math.Truncate(x);

    public static int Min(int a, int b) => Math.Min(a, b);

    public static double Min(double a, double b) => Math.Min(a, b);

    public static int Max(int a, int b) => Math.Max(a, b);

    public static int Sqr(int a) => a * a;

    public static int StrToInt(string s) => int.Parse(s.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture);

    /// <summary>A dot is the decimal separator whatever the culture.</summary>
    public static double StrToFloat(string s) => double.Parse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture);

    public static void Swap<T>(ref T a, ref T b)
    {
      T c = a;
      a = b;
      b = c;
    }

    /// <summary>Concatenation of a string and a value, as compiled Pascal code builds strings.</summary>
    public static string Concat(string a, object b) => a + Str(b);
  }
}

namespace PABCExtensions
{
  public static class PABCExtensions
  {
    public static void __InitModule__() { }
  }
}

namespace __RedirectIOMode
{
  public static class __RedirectIOMode
  {
    public static void __InitModule__() { }
  }
}

namespace PABCSystem_implementation______
{
  /// <summary>The compiler's start and finish of the PABCSystem module.</summary>
  public static class PABCSystem_implementation______
  {
    public static void __InitModule__() => PABCSystem.PABCSystem.__InitModule__();

    public static void __FinalizeModule__() => PABCSystem.PABCSystem.Flush();

    public static bool IsDigit(char c) => c >= '0' && c <= '9';
  }
}

namespace PABCExtensions_implementation______
{
  public static class PABCExtensions_implementation______
  {
    public static void __InitModule__() => PABCExtensions.PABCExtensions.__InitModule__();
  }
}
