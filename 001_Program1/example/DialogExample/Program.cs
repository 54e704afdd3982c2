// The dialogs' example: opens Form3 (LePage), or Form4 (About) when given "about", from the
// folder that holds Program1.exe, lepage.exe, lepage.inp and the arrow images.
using System;
using System.Windows.Forms;

static class DialogExample
{
  [STAThread]
  static void Main(string[] args)
  {
    Application.Run(args.Length > 0 && args[0] == "about" ? (Form)new Program1.Form4() : new Program1.Form3());
  }
}
