/*
 * Drives Form3 and Form4 the way the example opens them. Each test writes lepage.inp beside the
 * running program and opens a form. It then sets or reads the form's private controls through
 * reflection, and either clicks its buttons or calls its private handlers directly. The file must
 * be written before Form3 is built, because what the form shows depends on the CRIT and METR lines
 * in it.
 */
using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Program1;
using Xunit;

/// <summary>Form3 and Form4 as the example opens them, run from the folder of lepage.exe.</summary>
public class DialogTests
{
  static string Input => Path.Combine(Application.StartupPath, "lepage.inp");

  /// <summary>
  /// Rewrites the whole input file on every call, with only CRIT and METR varying, so no test
  /// depends on what an earlier one left behind. DoEvents then handles pending window messages
  /// before the caller reads the controls.
  /// </summary>
  static Form3 Open(string crit = "2.5", string metr = "0.1")
  {
    File.WriteAllLines(Input, new[] { "test cell", "CRIT    " + crit, "METR    " + metr, "CELL    4.0 4.05 6.0 90 90.8 90", "LATTICE P", "END" });
    // The fonts of the forms closed before are finalized while this thread waits: libgdiplus can
    // crash when the finalizer thread deletes a font while another thread draws text.
    GC.Collect();
    GC.WaitForPendingFinalizers();
    var f = new Form3();
    f.Show();
    Application.DoEvents();
    return f;
  }

  /// <summary>
  /// A wrong field name makes GetField return null, and the call then fails with
  /// NullReferenceException instead of an assertion message.
  /// </summary>
  static T Get<T>(Form f, string name) => (T)f.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f);

  static void Run(Form f, string handler, object e) => f.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new[] { null, e });

  /// <summary>
  /// Index 0 is the arrow that steps back and index 1 the one that steps forward, as the enabled
  /// states on the first and last matrix show.
  /// </summary>
  static Button Arrow(Form3 f, int i) => Get<Button[]>(f, "butNrOfTrs")[i];

  static string Shown(Form3 f) => Get<TextBox>(f, "textBoxO3").Text;

  static string Number(Form3 f) => Get<TextBox>(f, "txtBoxNrOfTrs").Text;

  [Fact]
  public void D1_ShowsTheFirstMatrixAndTheArrowsPageThroughTheRest()
  {
    Form3 f = Open();
    Assert.Equal("1", Number(f));
    // Every carriage return is removed and each newline is then widened to CR LF, so the
    // comparison passes whichever line ending the box holds.
    Assert.StartsWith("     1   0   0\r\n     0   1   0\r\n     0   0   1\r\n\r\n   A'=    4.0000", Shown(f).Replace("\r", "").Replace("\n", "\r\n"));
    Assert.Equal((false, true), (Arrow(f, 0).Enabled, Arrow(f, 1).Enabled));
    Arrow(f, 1).PerformClick();
    Assert.Equal("2", Number(f));
    Assert.Contains("A'=    4.0500   B'=    4.0000", Shown(f));
    Assert.Equal((true, false), (Arrow(f, 0).Enabled, Arrow(f, 1).Enabled));
    Arrow(f, 0).PerformClick();
    Assert.Equal("1", Number(f));
    Assert.Equal((false, true), (Arrow(f, 0).Enabled, Arrow(f, 1).Enabled));
    f.Close();
  }

  [Fact]
  public void D1_ANumberTypedInTheCounterOutsideTheMatricesGoesToTheNearestOne()
  {
    Form3 f = Open();
    TextBox number = Get<TextBox>(f, "txtBoxNrOfTrs");
    number.Text = "2";
    // Forward from 2 asks for matrix 3, which is past the last of the two, so the counter stays at
    // 2.
    Arrow(f, 1).PerformClick();
    Assert.Equal("2", Number(f));
    Assert.Contains("A'=    4.0500   B'=    4.0000", Shown(f));
    number.Text = "abc";
    Arrow(f, 0).PerformClick();
    Assert.Equal("1", Number(f));
    Assert.Contains("A'=    4.0000   B'=    4.0500", Shown(f));
    f.Close();
  }

  [Fact]
  public void D1_NoSolutionOrOneLeavesTheArrowsOff()
  {
    Form3 f = Open(crit: "0.5");
    Assert.Contains("No Solutions!!!", Shown(f));
    Assert.Equal("", Number(f));
    Assert.Equal((false, false), (Arrow(f, 0).Enabled, Arrow(f, 1).Enabled));
    f.Close();
    // A METR of 0.01 leaves exactly one matrix, so neither arrow has anywhere to go.
    f = Open(metr: "0.01");
    Assert.Equal("1", Number(f));
    Assert.Equal((false, false), (Arrow(f, 0).Enabled, Arrow(f, 1).Enabled));
    f.Close();
  }

  [Fact]
  public void D2_LePageWritesCritAndMetrThenRunsAgain()
  {
    Form3 f = Open();
    Arrow(f, 1).PerformClick();
    Get<TextBox>(f, "textBox1").Text = "0,5";
    Get<TextBox>(f, "textBox2").Text = "0.2";
    Get<Button>(f, "button1").PerformClick();
    // The comma typed in the CRIT box is written as a dot, and the other lines keep their text and
    // order.
    Assert.Equal(new[] { "test cell", "CRIT    0.5", "METR    0.2", "CELL    4.0 4.05 6.0 90 90.8 90", "LATTICE P", "END" }, File.ReadAllLines(Input));
    Assert.Contains("No Solutions!!!", Shown(f));
    Assert.Equal((false, false), (Arrow(f, 0).Enabled, Arrow(f, 1).Enabled));
    f.Close();
  }

  [Fact]
  public void D2_BoxesMoveTheSlidersAndOutOfRangeTextIsRestored()
  {
    Form3 f = Open();
    TextBox crit = Get<TextBox>(f, "textBox1"), metr = Get<TextBox>(f, "textBox2");
    TrackBar critBar = Get<TrackBar>(f, "trackBar1"), metrBar = Get<TrackBar>(f, "trackBar2");
    var enter = new KeyEventArgs(Keys.Return);
    crit.Text = "0,5";
    Run(f, "textBox1_KeyDown", enter);
    // The sliders hold a hundred times the box value: 0.5 is 50, 0.3 is 30 and the default 2.5 is
    // 250.
    Assert.Equal(50, critBar.Value);
    Assert.True(enter.SuppressKeyPress);
    // Each of these is rejected, so the box goes back to the last accepted value, now shown with a
    // dot, and the slider stays where it was.
    foreach (string text in new[] { "7", "0.001", "abc" })
    {
      crit.Text = text;
      Run(f, "textBox1_KeyDown", new KeyEventArgs(Keys.Return));
      Assert.Equal(("0.5", 50), (crit.Text, critBar.Value));
    }
    metr.Text = "1.5";
    Run(f, "textBox2_LostFocus", EventArgs.Empty);
    Assert.Equal(("0.1", 10), (metr.Text, metrBar.Value));
    metr.Text = " 0.3";
    Run(f, "textBox2_KeyDown", new KeyEventArgs(Keys.Return));
    Assert.Equal(30, metrBar.Value);
    // Setting Value from code raises no Scroll event, so the handler is called by hand.
    critBar.Value = 125;
    Run(f, "trackBar1_Scroll", EventArgs.Empty);
    Assert.Equal("1.25", crit.Text);
    Get<Button>(f, "butDefault").PerformClick();
    Assert.Equal((250, 10, "2.5", "0,1"), (critBar.Value, metrBar.Value, crit.Text, metr.Text));
    f.Close();
  }

  [Theory]
  [InlineData("2.5", 2.5f)]
  [InlineData(" 0,5 ", 0.5f)]
  [InlineData("1,234.5", 0f)]
  [InlineData("abc", 0f)]
  public void ChangeToFloatTakesADotOrACommaAndGivesZeroForNoNumber(string text, float value)
  {
    // Text with both a comma and a dot, such as 1,234.5, gives 0, just as letters do.
    Assert.Equal(value, new Form3().changeToFloat(text));
  }

  [Fact]
  public void D2_ADotValueIsReadInACommaCulture()
  {
    // The culture is restored in finally, so a failed assertion does not leave de-DE in place for
    // the tests that follow.
    CultureInfo culture = Thread.CurrentThread.CurrentCulture;
    Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
    try
    {
      Form3 f = Open();
      Get<TextBox>(f, "textBox2").Text = "0.05";
      Run(f, "textBox2_KeyDown", new KeyEventArgs(Keys.Return));
      // de-DE uses a comma as its decimal separator, yet 0.05 still reaches the slider as 5.
      Assert.Equal(5, Get<TrackBar>(f, "trackBar2").Value);
      f.Close();
    }
    finally
    {
      Thread.CurrentThread.CurrentCulture = culture;
    }
  }

  [Fact]
  public void D3_AboutShowsTheVersionLine()
  {
    var f = new Form4();
    f.Show();
    Assert.Equal("Ind_X_GUI   v. 1.0", Get<RichTextBox>(f, "richTextBox1").Text);
    f.Close();
  }
}
