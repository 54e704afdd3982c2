// Stand-in for PascalABC.NET's GraphABC unit, which no package registry serves: a drawing window
// made with Windows Forms and System.Drawing. It holds only the members the map editor calls.
// Everything is drawn into a picture buffer with the current pen, brush and font; after
// LockDrawing the window shows the buffer only on Redraw. Keys and mouse events are handed on
// as GraphABC does, and after SetGraphABCIO the run-time library's ReadString and ReadInteger
// read a line typed into an input box at the bottom of the window. Closing the window ends
// the program.
using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace GraphABC
{
  /// <summary>An off-screen picture, drawn with the window's current pen and brush.</summary>
  public class Picture
  {
    public Bitmap bmp;

    public Picture(int w, int h)
    {
      bmp = new Bitmap(w, h);
    }

    public Picture(string file)
    {
      using (Image image = Image.FromFile(file)) bmp = new Bitmap(image);
    }

    public int Width => bmp.Width;

    public int Height => bmp.Height;

    void Paint(Action<Graphics> draw)
    {
      using (Graphics g = Graphics.FromImage(bmp)) draw(g);
    }

    public void Line(int x1, int y1, int x2, int y2) => Paint(g => GraphABC.Line(g, x1, y1, x2, y2));

    public void Rectangle(int x1, int y1, int x2, int y2) => Paint(g => GraphABC.Rectangle(g, x1, y1, x2, y2, true));

    public void Clear(Color c) => Paint(g => g.Clear(c));

    /// <summary>Copies the part src of picture p onto the part dst of this picture.</summary>
    public void CopyRect(Rectangle dst, Picture p, Rectangle src) => Paint(g => g.DrawImage(p.bmp, dst, src, GraphicsUnit.Pixel));

    public Color GetPixel(int x, int y) => bmp.GetPixel(x, y);

    /// <summary>Draws the picture into the window at (x, y), pixel for pixel.</summary>
    public void Draw(int x, int y) => GraphABC.Paint(g => g.DrawImage(bmp, new System.Drawing.Rectangle(x, y, bmp.Width, bmp.Height)));
  }

  /// <summary>The window object that Window() returns.</summary>
  public class GraphABCWindow
  {
    public bool IsFixedSize
    {
      get => GraphABC.form?.FormBorderStyle == FormBorderStyle.FixedSingle;
      set => GraphABC.OnWindow(f =>
      {
        f.FormBorderStyle = value ? FormBorderStyle.FixedSingle : FormBorderStyle.Sizable;
        f.MaximizeBox = !value;
      });
    }
  }

  public static class GraphABC
  {
    static readonly object sync = new object();
    static Bitmap buffer = new Bitmap(640, 480);
    static Bitmap shown;
    static bool locked;
    static Color penColor = Color.Black, brushColor = Color.White, fontColor = Color.Black;
    static int penWidth = 1, fontSize = 10, originX, originY;
    static double angle;
    static readonly GraphABCWindow window = new GraphABCWindow();
    internal static GraphABCForm form;
    static Thread ui;
    internal static readonly WindowInput input = new WindowInput();

    /// <summary>Key down and up, with the virtual-key code.</summary>
    public static Action<int> OnKeyDown, OnKeyUp;

    /// <summary>Mouse down and move, with x, y and the button (1 left, 2 right, 0 none).</summary>
    public static Action<int, int, int> OnMouseDown, OnMouseMove;

    internal static void OpenWindow()
    {
      var ready = new ManualResetEventSlim();
      ui = new Thread(() =>
      {
        form = new GraphABCForm(buffer.Width, buffer.Height);
        form.Shown += (s, e) => ready.Set();
        Application.Run(form);
      });
      ui.SetApartmentState(ApartmentState.STA);
      ui.IsBackground = true;
      ui.Start();
      ready.Wait();
      Redraw();
    }

    internal static void WaitWindowClosed() => ui?.Join();

    internal static void OnWindow(Action<Form> action)
    {
      if (form != null) form.Invoke(action, form);
    }

    internal static void Paint(Action<Graphics> draw)
    {
      lock (sync)
      {
        using (Graphics g = Graphics.FromImage(buffer))
        {
          g.TranslateTransform(originX, originY);
          g.RotateTransform((float)angle);
          draw(g);
        }
      }
      if (!locked) Redraw();
    }

    internal static void PaintShown(Graphics g)
    {
      lock (sync)
        if (shown != null) g.DrawImage(shown, new System.Drawing.Rectangle(0, 0, shown.Width, shown.Height));
    }

    internal static void Line(Graphics g, int x1, int y1, int x2, int y2)
    {
      using (Pen pen = new Pen(penColor, penWidth)) g.DrawLine(pen, x1, y1, x2, y2);
    }

    internal static void Rectangle(Graphics g, int x1, int y1, int x2, int y2, bool fill)
    {
      if (fill) using (Brush brush = new SolidBrush(brushColor)) g.FillRectangle(brush, x1, y1, x2 - x1, y2 - y1);
      using (Pen pen = new Pen(penColor, penWidth)) g.DrawRectangle(pen, x1, y1, x2 - x1, y2 - y1);
    }

    static Font CurrentFont() => new Font(FontFamily.GenericSansSerif, fontSize);

    static SizeF Measure(string s)
    {
      lock (sync)
        using (Graphics g = Graphics.FromImage(buffer))
        using (Font font = CurrentFont())
          return g.MeasureString(s, font);
    }

    static void Text(Graphics g, float x, float y, string s, bool centered)
    {
      using (Font font = CurrentFont())
      using (Brush brush = new SolidBrush(fontColor))
      using (StringFormat format = new StringFormat())
      {
        if (centered) format.Alignment = format.LineAlignment = StringAlignment.Center;
        g.DrawString(s, font, brush, x, y, format);
      }
    }

    public static Color RGB(int r, int g, int b) => Color.FromArgb(r, g, b);

    public static Color ARGB(int a, int r, int g, int b) => Color.FromArgb(a, r, g, b);

    public static void SetPenColor(Color c) => penColor = c;

    public static void SetPenWidth(int w) => penWidth = w;

    public static void SetBrushColor(Color c) => brushColor = c;

    public static void SetFontColor(Color c) => fontColor = c;

    public static void SetFontSize(int size) => fontSize = size;

    public static int FontSize() => fontSize;

    public static void Line(int x1, int y1, int x2, int y2) => Paint(g => Line(g, x1, y1, x2, y2));

    /// <summary>A rectangle filled with the brush and outlined with the pen.</summary>
    public static void Rectangle(int x1, int y1, int x2, int y2) => Paint(g => Rectangle(g, x1, y1, x2, y2, true));

    /// <summary>A rectangle outlined with the pen only.</summary>
    public static void DrawRectangle(int x1, int y1, int x2, int y2) => Paint(g => Rectangle(g, x1, y1, x2, y2, false));

    public static void Polygon(Point[] points) => Paint(g =>
    {
      using (Brush brush = new SolidBrush(brushColor)) g.FillPolygon(brush, points);
      using (Pen pen = new Pen(penColor, penWidth)) g.DrawPolygon(pen, points);
    });

    public static void DrawCircle(int x, int y, int r) => Paint(g =>
    {
      using (Pen pen = new Pen(penColor, penWidth)) g.DrawEllipse(pen, x - r, y - r, 2 * r, 2 * r);
    });

    /// <summary>Text from its top left corner, on a background of the brush colour.</summary>
    public static void TextOut(int x, int y, string s) => Paint(g =>
    {
      SizeF size = Measure(s);
      using (Brush brush = new SolidBrush(brushColor)) g.FillRectangle(brush, x, y, size.Width, size.Height);
      Text(g, x, y, s, false);
    });

    /// <summary>Text centred on (x, y), line by line.</summary>
    public static void DrawTextCentered(int x, int y, string s) => Paint(g => Text(g, x, y, s, true));

    /// <summary>Text centred in the rectangle (x1, y1)-(x2, y2).</summary>
    public static void DrawTextCentered(int x1, int y1, int x2, int y2, string s) => DrawTextCentered((x1 + x2) / 2, (y1 + y2) / 2, s);

    public static int TextWidth(string s) => (int)Math.Ceiling(Measure(s).Width);

    public static int TextHeight(string s) => (int)Math.Ceiling(Measure(s).Height);

    public static void SetCoordinateOrigin(int x, int y)
    {
      originX = x;
      originY = y;
    }

    /// <summary>Turns the axes by a degrees, clockwise on the screen.</summary>
    public static void SetCoordinateAngle(double a) => angle = a;

    public static int WindowWidth() => buffer.Width;

    public static int WindowHeight() => buffer.Height;

    /// <summary>Sizes the drawing area, and the window's inside with it; what was drawn stays.</summary>
    public static void SetWindowSize(int w, int h)
    {
      lock (sync)
      {
        Bitmap old = buffer;
        buffer = new Bitmap(w, h);
        using (Graphics g = Graphics.FromImage(buffer)) g.DrawImage(old, new System.Drawing.Rectangle(0, 0, old.Width, old.Height));
      }
      OnWindow(f => f.ClientSize = new Size(w, h));
      if (!locked) Redraw();
    }

    public static void SetWindowCaption(string s) => OnWindow(f => f.Text = s);

    public static GraphABCWindow Window() => window;

    public static void CenterWindow() => OnWindow(f =>
    {
      Rectangle screen = Screen.FromControl(f).WorkingArea;
      f.Location = new Point(screen.Left + (screen.Width - f.Width) / 2, screen.Top + (screen.Height - f.Height) / 2);
    });

    /// <summary>From now on the window shows what was drawn only on Redraw.</summary>
    public static void LockDrawing() => locked = true;

    public static void Redraw()
    {
      lock (sync)
      {
        shown?.Dispose();
        shown = (Bitmap)buffer.Clone();
      }
      if (form != null) form.BeginInvoke((Action)form.Invalidate);
    }

    /// <summary>ReadString and ReadInteger read lines typed into the window.</summary>
    public static void SetGraphABCIO() => PABCSystem.PABCSystem.SetInput(input);

    /// <summary>ReadString and ReadInteger read the console again.</summary>
    public static void SetConsoleIO() => PABCSystem.PABCSystem.SetInput(null);
  }

  /// <summary>The GraphABC window: shows the last redrawn picture and hands on keys and mouse.</summary>
  class GraphABCForm : Form
  {
    internal readonly Panel inputPanel = new Panel { Dock = DockStyle.Bottom, Height = 26, Visible = false };
    internal readonly TextBox inputBox = new TextBox { Dock = DockStyle.Fill };
    readonly Button enter = new Button { Dock = DockStyle.Right, Text = "Enter", Width = 70 };

    public GraphABCForm(int w, int h)
    {
      Text = "GraphABC.NET";
      ClientSize = new Size(w, h);
      StartPosition = FormStartPosition.Manual;
      DoubleBuffered = true;
      inputPanel.Controls.Add(inputBox);
      inputPanel.Controls.Add(enter);
      Controls.Add(inputPanel);
      AcceptButton = enter;
      enter.Click += (s, e) =>
      {
        inputPanel.Visible = false;
        Focus();
        GraphABC.input.lines.Add(inputBox.Text);
      };
    }

    static int ButtonCode(MouseButtons b) => b == MouseButtons.Left ? 1 : b == MouseButtons.Right ? 2 : 0;

    protected override void OnPaintBackground(PaintEventArgs e) { }

    protected override void OnPaint(PaintEventArgs e) => GraphABC.PaintShown(e.Graphics);

    protected override void OnKeyDown(KeyEventArgs e) => GraphABC.OnKeyDown?.Invoke((int)e.KeyCode);

    protected override void OnKeyUp(KeyEventArgs e) => GraphABC.OnKeyUp?.Invoke((int)e.KeyCode);

    protected override void OnMouseDown(MouseEventArgs e) => GraphABC.OnMouseDown?.Invoke(e.X, e.Y, ButtonCode(e.Button));

    protected override void OnMouseMove(MouseEventArgs e) => GraphABC.OnMouseMove?.Invoke(e.X, e.Y, ButtonCode(e.Button));

    protected override void OnFormClosed(FormClosedEventArgs e) => Environment.Exit(0);
  }

  /// <summary>Lines typed into the window's input box; each read opens the box and waits for Enter.</summary>
  class WindowInput : TextReader
  {
    internal readonly BlockingCollection<string> lines = new BlockingCollection<string>();

    public override string ReadLine()
    {
      GraphABC.OnWindow(f =>
      {
        var w = (GraphABCForm)f;
        w.inputBox.Text = "";
        w.inputPanel.Visible = true;
        w.inputBox.Focus();
      });
      return lines.Take();
    }
  }
}

namespace GraphABCHelper_implementation______
{
  public static class GraphABCHelper_implementation______
  {
    /// <summary>Start of the GraphABCHelper module; the stand-in has nothing to prepare.</summary>
    public static void __InitModule__() { }
  }
}

namespace GraphABC_implementation______
{
  public static class GraphABC_implementation______
  {
    /// <summary>Start of the GraphABC module: opens the window.</summary>
    public static void __InitModule__() => GraphABC.GraphABC.OpenWindow();

    /// <summary>End of the GraphABC module: the program lasts until the window is closed.</summary>
    public static void __FinalizeModule__() => GraphABC.GraphABC.WaitWindowClosed();
  }
}
