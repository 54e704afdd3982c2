using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Program1;
using Xunit;
using Xunit.Abstractions;
using Xunit.Sdk;
using Window = GraphABC.GraphABC;

/// <summary>Runs the tests of a class in the order of their names.</summary>
public class ByName : ITestCaseOrderer
{
  public IEnumerable<T> OrderTestCases<T>(IEnumerable<T> cases) where T : ITestCase => cases.OrderBy(c => c.TestMethod.Method.Name);
}

/// <summary>
/// The map editor as its user runs it: Program.Main on its own thread in a folder of test data,
/// lines typed into the GraphABC window's input box, keys and clicks handed on as the window does.
/// </summary>
public class EditorSession : IDisposable
{
  public readonly string Dir = MapData.Folder();

  public EditorSession()
  {
    Directory.CreateDirectory(Path.Combine(Dir, "lib2"));
    File.WriteAllText(Path.Combine(Dir, "lib2", "map.tmx"), MapData.Tmx("Gate"));
    File.Copy(Path.Combine(Dir, "tiles.png"), Path.Combine(Dir, "lib2", "tiles.png"));
    Environment.CurrentDirectory = Dir;
    new Thread(Program.Main) { IsBackground = true }.Start();
  }

  public static T WaitFor<T>(Func<T> probe)
  {
    var clock = Stopwatch.StartNew();
    while (true)
    {
      T value = probe();
      if (!EqualityComparer<T>.Default.Equals(value, default(T))) return value;
      if (clock.Elapsed > TimeSpan.FromSeconds(20)) throw new TimeoutException("The editor did not get there");
      Thread.Sleep(20);
    }
  }

  static Form Form => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "GraphABCForm");

  static TextBox InputBox(Form f) => f.Controls.OfType<Panel>().Single().Controls.OfType<TextBox>().Single();

  /// <summary>Waits until the editor shows its input box, waiting for a line: what the last line asked for is done.</summary>
  public static Form WaitForPrompt()
  {
    Form f = WaitFor(() => Form);
    WaitFor(() => (bool)f.Invoke((Func<bool>)(() => InputBox(f).Parent.Visible)));
    return f;
  }

  /// <summary>Waits for the input box, types the line and presses Enter.</summary>
  public void Type(string line)
  {
    Form f = WaitForPrompt();
    f.Invoke((Action)(() =>
    {
      InputBox(f).Text = line;
      ((Button)f.AcceptButton).PerformClick();
    }));
  }

  /// <summary>Holds the key down until the editor has done what it should.</summary>
  public void Key(int code, Func<bool> done)
  {
    Window.OnKeyDown(code);
    WaitFor(done);
    Window.OnKeyUp(code);
  }

  /// <summary>A left click on the world point (x, y) in the window.</summary>
  public void Click(double x, double y) => Window.OnMouseDown((int)x - Program.off_x1 + 450, (int)y - Program.off_y1 + 300, 1);

  public void Dispose()
  {
    // Leaves the editor waiting in the sprite manager, where it touches nothing.
    Window.OnKeyDown(77);
    WaitForPrompt();
  }
}

[TestCaseOrderer("ByName", "Program1Tests")]
public class EditorSessionTests : IClassFixture<EditorSession>
{
  readonly EditorSession editor;
  string Dir => editor.Dir;

  public EditorSessionTests(EditorSession editor) => this.editor = editor;

  [Fact]
  public void M01_MapManagerExportsDeletesAndImports()
  {
    // Files are read only once the editor asks again: a read while it copies makes its copy fail.
    editor.Type("export lib1");
    EditorSession.WaitForPrompt();
    Assert.True(File.Exists(Path.Combine(Dir, "lib1", "tiles.png")));
    Assert.Equal(File.ReadAllText(Path.Combine(Dir, "map.tmx")), File.ReadAllText(Path.Combine(Dir, "lib1", "map.tmx")));
    editor.Type("delete lib1");
    EditorSession.WaitForPrompt();
    Assert.False(Directory.Exists(Path.Combine(Dir, "lib1")));
    editor.Type("import lib2");
    EditorSession.WaitForPrompt();
    Assert.Contains("Gate", File.ReadAllText(Path.Combine(Dir, "map.tmx")));
  }

  [Fact]
  public void M02_AnEmptyLineLoadsTheMapForEditing()
  {
    editor.Type("");
    EditorSession.WaitFor(() => Window.OnMouseMove != null);
    Assert.Equal(new[] { 6, 4, 8 }, new[] { Program.map_width1, Program.map_height1, Program.tile_size1 });
    Assert.Equal(MapData.Layer(0), Program.lay_bg1);
    Assert.Equal(MapData.Layer(5), Program.lay_fg1);
    Assert.Equal(new[] { "sp_p_00", "Gate" }, Program.gobjs1.Select(o => o.name1));
    Assert.Single(Program.clsn1);
    Assert.Equal(9, Program.tls1.Length);
    Assert.Equal(new System.Drawing.Size(6, 5), Program.sprites1["crate"].bmp.Size);
  }

  [Fact]
  public void M03_WasdMovesTheCameraPAndLToggle()
  {
    int x = Program.off_x1, y = Program.off_y1;
    editor.Key(68, () => Program.off_x1 > x);
    editor.Key(83, () => Program.off_y1 > y);
    editor.Key(65, () => Program.off_x1 <= x);
    editor.Key(87, () => Program.off_y1 <= y);
    bool palette = Program.showpalette1, background = Program.draw_in_bg1;
    editor.Key(80, () => Program.showpalette1 != palette);
    editor.Key(76, () => Program.draw_in_bg1 != background);
    editor.Key(80, () => Program.showpalette1 == palette);
  }

  [Fact]
  public void M07_ObjectEditorRunsTypedCommands()
  {
    editor.Key(73, () => Program.inspector_mode1);
    editor.Click(100, 24);
    editor.Type("name Gate7");
    editor.Type("xpos 44.25");
    editor.Type("ypos 30");
    editor.Type("addprop weapon ak47");
    editor.Type("setprop weapon m16");
    editor.Type("delprop 0");
    editor.Type("light");
    editor.Type("totop");
    // A click on empty space adds an object, once the editor has done totop and waits again.
    EditorSession.WaitForPrompt();
    editor.Click(5, 5);
    editor.Type("exit");
    EditorSession.WaitFor(() => Program.inspector_id1 == -1);
    gobj1 gate = Program.gobjs1[0];
    Assert.Equal(("Gate7", 44.25, 30.0), (gate.name1, gate.x1, gate.y1));
    Assert.Equal(new[] { new KeyValuePair<string, string>("weapon", "m16") }, gate.props1);
    Assert.False(Program.backday1);
    Assert.Equal(new[] { "sp_p_00", "Empty" }, Program.gobjs1.Skip(1).Select(o => o.name1));
    editor.Click(5, 5);
    editor.Type("delete");
    EditorSession.WaitFor(() => Program.gobjs1.Count == 2);
  }

  [Fact]
  public void M08_ResizeReadsWidthHeightAndAlignMode()
  {
    Window.OnKeyDown(82);
    editor.Type("10");
    editor.Type("8");
    editor.Type("22");
    // The map size is set last, after both layers.
    EditorSession.WaitFor(() => Program.map_height1 == 8);
    Window.OnKeyUp(82);
    Assert.Equal(new[] { 10, 8 }, new[] { Program.map_width1, Program.map_height1 });
    Assert.Equal(MapData.Layer(0)[3, 5], Program.lay_bg1[5, 7]);
    // Each layer's call moves colliders and objects by 2 cells of half a tile: 16 px in all.
    Assert.Equal(new System.Drawing.Point(26, 21), Program.clsn1[0][0]);
    Assert.Equal((60.25, 46.0), (Program.gobjs1[0].x1, Program.gobjs1[0].y1));
  }

  [Fact]
  public void M08_ResizeWithAWrongNumberLeavesTheMapAsItWas()
  {
    Window.OnKeyDown(82);
    editor.Type("30");
    editor.Type("abc");
    EditorSession.WaitFor(() => !Program.keys1[82]);
    Window.OnKeyUp(82);
    Assert.Equal(new[] { 10, 8, 10 }, new[] { Program.map_width1, Program.map_height1, Program.lay_fg1.GetLength(1) });
  }

  [Fact]
  public void M09_SpriteManagerInsertsFindsAndRemovesFrames()
  {
    Window.OnKeyDown(77);
    editor.Type("insert box 0 0 4 3");
    editor.Type("find box");
    EditorSession.WaitFor(() => Program.sprites1.ContainsKey("box"));
    Assert.Contains("<key>box.png</key>", File.ReadAllText(Path.Combine(Dir, "menuTexture.plist")));
    editor.Type("remove crate");
    editor.Type("");
    EditorSession.WaitFor(() => !Program.keys1[77]);
    Window.OnKeyUp(77);
    Assert.Equal(new[] { "box" }, Program.sprites1.Keys);
  }

  [Fact]
  public void M10_TSavesTheMapAndShowsMapSaved()
  {
    editor.Key(84, () => Program.popup_text1 == "Map Saved");
    string map = File.ReadAllText(Path.Combine(Dir, "map.tmx"));
    Assert.StartsWith("<map version=\"1.0\" width=\"10\" height=\"8\"", map);
    string[] layers = Program.betw1(map, "compression=\"gzip\">", "</data>");
    Assert.Equal(Program.lay_bg1, Program.decodelayout1(layers[0], 10));
    Assert.Equal(Program.lay_fg1, Program.decodelayout1(layers[1], 10));
    Assert.Contains("<object id=\"1\" name=\"Gate7\" x=\"60\" y=\"46\">", map);
    Assert.Contains("<object id=\"3\" name=\"co_poly\"", map);
  }

  [Fact]
  public void M11_ObjectEditorGeneralCommandsClearTheMap()
  {
    editor.Click(60, 46);
    editor.Type("clear_background");
    editor.Type("clear_foreground");
    editor.Type("delete_all_collisions");
    editor.Type("delete_all_objects");
    // delete_all_objects clears the list and then closes the object editor.
    EditorSession.WaitFor(() => Program.inspector_id1 == -1);
    Assert.Empty(Program.gobjs1);
    Assert.Empty(Program.clsn1);
    Assert.All(Program.lay_bg1.Cast<byte>().Concat(Program.lay_fg1.Cast<byte>()), b => Assert.Equal(0, b));
  }
}
