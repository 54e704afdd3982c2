// Stand-in for the external LePage program (reduced-cell search) that Form3 runs; the real one
// is not available here. It reads the input file named by its argument (CRIT and METR lines and
// the CELL line: a b c alpha beta gamma) and writes lepage.lis beside it in the layout Form3
// reads. It finds no solution when an angle is further than CRIT degrees from 90, and otherwise
// one for each order of the axes whose edges stay ascending within METR.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

static class LePage
{
  const string Header = "=== TRANSFORMATION MATRIX: INPUT (A,B,C) TO CONVENTIONAL CELL(A', B', C') ===";
  static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

  static int Main(string[] args)
  {
    string input = Path.GetFullPath(args.Length > 0 ? args[0] : "lepage.inp");
    double crit = 0, metr = 0;
    double[] cell = null;
    foreach (string line in File.ReadAllLines(input))
    {
      string[] w = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
      if (w.Length < 2) continue;
      string key = w[0].ToUpperInvariant();
      if (key == "CRIT") crit = double.Parse(w[1], Inv);
      else if (key == "METR") metr = double.Parse(w[1], Inv);
      else if (key == "CELL" && w.Length >= 7) cell = w.Skip(1).Take(6).Select(v => double.Parse(v, Inv)).ToArray();
    }
    if (cell == null)
    {
      Console.Error.WriteLine("lepage: no CELL line in " + input);
      return 1;
    }
    double deviation = cell.Skip(3).Max(angle => Math.Abs(angle - 90));
    var lines = new List<string> { " LePage stand-in", string.Format(Inv, " CRIT {0}  METR {1}", crit, metr), "" };
    var solutions = new List<int[]>();
    if (deviation <= crit)
      foreach (int[] p in new[] { new[] { 0, 1, 2 }, new[] { 0, 2, 1 }, new[] { 1, 0, 2 }, new[] { 1, 2, 0 }, new[] { 2, 0, 1 }, new[] { 2, 1, 0 } })
        if (cell[p[0]] <= cell[p[1]] + metr && cell[p[1]] <= cell[p[2]] + metr) solutions.Add(p);
    for (int s = 0; s < solutions.Count; s++)
    {
      int[] p = solutions[s];
      lines.Add(Header);
      lines.Add(string.Format(Inv, " Solution {0} of {1}", s + 1, solutions.Count));
      lines.Add(" Axis order: " + string.Join(" ", p.Select(i => "abc"[i])));
      lines.Add(string.Format(Inv, " Largest angle deviation from 90: {0:F3} deg (CRIT {1})", deviation, crit));
      lines.Add(string.Format(Inv, " Edge order tolerance: {0} A (METR)", metr));
      lines.Add("");
      for (int row = 0; row < 3; row++)
        lines.Add("   " + string.Join(" ", Enumerable.Range(0, 3).Select(col => (p[row] == col ? 1 : 0).ToString().PadLeft(3))));
      lines.Add("");
      lines.Add(string.Format(Inv, "   A'= {0,9:F4}   B'= {1,9:F4}   C'= {2,9:F4}", cell[p[0]], cell[p[1]], cell[p[2]]));
      lines.Add(string.Format(Inv, "   ALPHA'= {0,7:F3}   BETA'= {1,7:F3}   GAMMA'= {2,7:F3}", cell[3 + p[0]], cell[3 + p[1]], cell[3 + p[2]]));
      lines.Add("");
    }
    lines.Add(string.Format(Inv, " {0} solution(s)", solutions.Count));
    File.WriteAllLines(Path.Combine(Path.GetDirectoryName(input), "lepage.lis"), lines);
    return 0;
  }
}
