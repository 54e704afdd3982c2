/*
 * Calls the map editor's static functions directly, as main1 and the window's events would. Fresh
 * resets Program's shared globals to an empty map of known size. Each test then feeds screen
 * points and buttons to down1 and move1, or passes MapData text through the readers and writers,
 * and checks the globals or the returned values. One test instead starts the editor as its own
 * process and drives its window with the xdotool command.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using Program1;
using Xunit;

/// <summary>The editor's own functions, as main1 and the window's events call them.</summary>
public class EditorFunctionTests
{
  static Point P(int x, int y) => new Point(x, y);

  /// <summary>An empty map of w x h tiles of the given size, the camera at world (0, 0).</summary>
  static void Fresh(int tile = 100, int w = 8, int h = 6)
  {
    // init_globals1 runs first so that the fields set after it keep their values; the layers are
    // indexed [row, column], hence [h, w].
    Program.init_globals1();
    Program.tile_size1 = tile;
    Program.map_width1 = w;
    Program.map_height1 = h;
    Program.lay_bg1 = new byte[h, w];
    Program.lay_fg1 = new byte[h, w];
  }

  static string[] Xdotool(string args)
  {
    // Standard output is read to its end before WaitForExit, so a large output cannot fill the
    // pipe and leave both processes waiting.
    using (Process x = Process.Start(new ProcessStartInfo("xdotool", args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }))
    {
      string output = x.StandardOutput.ReadToEnd();
      x.WaitForExit();
      return output.Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
    }
  }

  [Fact]
  public void M2_AMissingTilesPngEndsTheEditorWithItsError()
  {
    string dir = MapData.Folder();
    File.Delete(Path.Combine(dir, "tiles.png"));
    // Starts the executable that is running the tests and hands it the editor assembly's path, so
    // the editor runs as a separate process in the folder that has no tiles.png.
    var psi = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, "\"" + typeof(Program).Assembly.Location + "\"")
    {
      WorkingDirectory = dir,
      UseShellExecute = false,
      RedirectStandardError = true,
    };
    // Windows with this title are noted before the start, so the new window is the id that is not
    // among them.
    string[] before = Xdotool("search --name \"Mini Militia\"");
    using (Process p = Process.Start(psi))
    {
      string errors = "";
      // Standard error is drained on its own thread while the loop below waits; errors is set only
      // when the stream ends, which is why the Join comes before the check.
      var reader = new Thread(() => errors = p.StandardError.ReadToEnd());
      reader.Start();
      string window = EditorSession.WaitFor(() => Xdotool("search --name \"Mini Militia\"").Except(before).FirstOrDefault());
      // Enter on an empty map manager line, typed into the window, leaves the manager.
      for (int i = 0; i < 60 && !p.HasExited; i++)
      {
        Xdotool("windowfocus " + window);
        Xdotool("key Return");
        p.WaitForExit(500);
      }
      Assert.True(p.HasExited);
      reader.Join();
      Assert.Equal(1, p.ExitCode);
      Assert.Contains("Error: There is no \"tiles.png\" file (place it in app folder)", errors);
    }
  }

  [Fact]
  public void M4_APaletteClickPicksATileAndDraggingPaintsIt()
  {
    Fresh();
    Program.showpalette1 = true;
    // With the palette shown, this click picks tile 18 and closes the palette, so the moves that
    // follow paint.
    Program.down1(70, 40, 1);
    Assert.Equal(18, Program.draw_idx1);
    Assert.False(Program.showpalette1);
    Program.move1(250, 150, 1);
    Program.move1(350, 150, 1);
    // Over 100 px tiles, the moves at (250, 150) and (350, 150) fall on row 1, columns 2 and 3.
    Assert.Equal(new byte[] { 0, 0, 18, 18, 0 }, Enumerable.Range(0, 5).Select(c => Program.lay_fg1[1, c]));
    Program.lay_fg1[5, 7] = 9;
    Program.showpalette1 = true;
    // (750, 550) falls on row 5, column 7, so the click picks the 9 that was just placed there.
    Program.down1(750, 550, 1);
    Assert.Equal(9, Program.draw_idx1);
    // Past the map's right or bottom edge a drag paints nothing and a click picks nothing.
    Program.move1(1300, 150, 1);
    Program.move1(250, 950, 1);
    Program.showpalette1 = true;
    Program.down1(1300, 150, 1);
    Assert.Equal((9, true), (Program.draw_idx1, Program.showpalette1));
    // The sum is only 18 + 18 + 9, so the moves and the click past the edges changed no cell.
    Assert.Equal(18 + 18 + 9, Program.lay_fg1.Cast<byte>().Sum(b => b));
  }

  [Fact]
  public void M5_CollisionEditorAddsAndRemovesPointsAndColliders()
  {
    Fresh();
    Program.collision_mode1 = true;
    // Button 2 starts a new collider at the point, and button 1 then adds points to it.
    Program.down1(100, 100, 2);
    Program.down1(200, 100, 1);
    Program.down1(200, 200, 1);
    Assert.Equal(new[] { P(100, 100), P(200, 100), P(200, 200) }, Program.clsn1[0]);
    // A click 5 px right of and 4 px below (200, 100) hits that point and removes it instead of
    // adding a new one.
    Program.down1(205, 104, 1);
    Assert.Equal(new[] { P(100, 100), P(200, 200) }, Program.clsn1[0]);
    Program.down1(300, 300, 2);
    // A button 2 click near a point of the first collider removes that whole collider, leaving
    // only the one begun at (300, 300).
    Program.down1(102, 98, 2);
    Assert.Equal(new[] { P(300, 300) }, Assert.Single(Program.clsn1));
    Program.down1(300, 300, 1);
    Assert.Empty(Program.clsn1);
  }

  [Fact]
  public void M6_InspectorAddsEmptyObjectsOpensThemAndShiftDragsThem()
  {
    Fresh();
    Program.off_x1 = 500;
    Program.inspector_mode1 = true;
    Program.down1(100, 100, 1);
    gobj1 o = Assert.Single(Program.gobjs1);
    // With off_x1 at 500, the click at screen x 100 adds the object at world x 150.
    Assert.Equal(("Empty", 150.0, 100.0), (o.name1, o.x1, o.y1));
    Assert.Equal(-1, Program.inspector_id1);
    Program.down1(110, 104, 1);
    // The first click only adds the object; a second click a few pixels away from it opens it as
    // index 0.
    Assert.Equal(0, Program.inspector_id1);
    Program.move1(104, 98, 0);
    Assert.Equal(150.0, o.x1);
    Program.keys1[16] = true;
    Program.move1(104, 98, 0);
    Program.move1(400, 300, 0);
    // With keys1[16] held, the object goes to the world point of the first move, 104 + 50 = 154
    // and 98; the far move to (400, 300) does not carry it along.
    Assert.Equal((154.0, 98.0), (o.x1, o.y1));
  }

  [Fact]
  public void ClicksWhileAFrameDrawsTheCollidersAndObjectsLeaveTheFrameWhole()
  {
    Fresh();
    Program.clsn1.Add(new[] { P(0, 0) });
    Exception error = null;
    var clock = Stopwatch.StartNew();
    // The frames are drawn as main1 draws them, while the clicks come from another thread, as the
    // window hands them on.
    var frames = new Thread(() =>
    {
      try
      {
        while (clock.ElapsedMilliseconds < 1500)
        {
          Program.draw_colls1();
          Program.draw_objs1();
        }
      }
      catch (Exception e)
      {
        // An exception on the drawing thread would not fail the test by itself, so it is kept for
        // the assertion at the end.
        error = e;
      }
    });
    frames.Start();
    Program.collision_mode1 = true;
    for (int i = 0; frames.IsAlive; i++)
    {
      Program.inspector_mode1 = i % 2 == 0;
      // The multipliers scatter the clicks over 900 x 600 px, and inspector mode alternates, so
      // the clicks add objects and collider points in turn while frames are drawn.
      Program.down1(i * 37 % 900, i * 53 % 600, 1);
    }
    Assert.Null(error);
  }

  [Fact]
  public void ModesTakeTheClickInTheirOrderAndOnlyALeftDragPaints()
  {
    Fresh();
    Program.showpalette1 = Program.collision_mode1 = Program.inspector_mode1 = true;
    // With all three modes on, a button 2 click goes to the inspector, which adds an object, and
    // not to the collision editor.
    Program.down1(70, 40, 2);
    Assert.Single(Program.gobjs1);
    Assert.Empty(Program.clsn1);
    Program.inspector_mode1 = false;
    Program.down1(70, 40, 2);
    Assert.Single(Program.clsn1);
    Program.collision_mode1 = false;
    Program.down1(600, 40, 2);
    Assert.Equal(1, Program.draw_idx1);
    // Neither a button 2 move nor a left move in inspector mode paints, so the sum below counts
    // only the background cell painted at (50, 50).
    Program.move1(150, 150, 2);
    Program.inspector_mode1 = true;
    Program.move1(250, 150, 1);
    Program.inspector_mode1 = false;
    Program.draw_in_bg1 = true;
    Program.move1(50, 50, 1);
    Assert.Equal(1, Program.lay_bg1[0, 0]);
    Assert.Equal(1, Program.lay_bg1.Cast<byte>().Sum(b => b) + Program.lay_fg1.Cast<byte>().Sum(b => b));
  }

  [Fact]
  public void BetwFindsMarkerPairsInOrderAndRbetwReplacesThem()
  {
    // Each start marker is paired with the next end marker after it: "<3" has no end and is
    // dropped, and a "]" before any "[" is skipped.
    Assert.Equal(new[] { "1", "2" }, Program.betw1("a<1>b<2>c<3", "<", ">"));
    Assert.Equal(new[] { "z" }, Program.betw1("x]y[z]", "[", "]"));
    Assert.Empty(Program.betw1("none", "<", ">"));
    Assert.Equal("<a>x</a><a>y</a><a>3</a>", Program.rbetw1("<a>1</a><a>2</a><a>3</a>", "<a>", "</a>", new[] { "x", "y" }));
    // With fewer replacements than pairs, the later pairs keep their text.
    Assert.Equal("<a>x</a><a>2", Program.rbetw1("<a>1</a><a>2", "<a>", "</a>", new[] { "x", "y" }));
    Assert.Equal("<a></a><a>y</a><a>longer</a>", Program.rbetw1("<a>long</a><a>2</a><a>3</a>", "<a>", "</a>", new[] { "", "y", "longer" }));
    // A replacement that contains the searched text is not searched again, so each X doubles only
    // once.
    Assert.Equal("aXXbXXc", Program.replaceall1("aXbXc", "X", "XX"));
  }

  [Fact]
  public void LayoutsSurviveEncodingAndDecodeRowByRow()
  {
    byte[,] m = MapData.Layer(3);
    string text = Program.encodelayout1(m);
    Assert.Equal(m, Program.decodelayout1(text, 6));
    // Width 3 reads the 24 cells in row order as 8 rows of 3: cell [1, 4] is cell 1 x 6 + 4 = 10,
    // which is row 3, column 1 when each row holds 3.
    byte[,] narrow = Program.decodelayout1(text, 3);
    Assert.Equal(new[] { 8, 3 }, new[] { narrow.GetLength(0), narrow.GetLength(1) });
    Assert.Equal(m[1, 4], narrow[3, 1]);
  }

  [Fact]
  public void ObjectsAreReadWithAndWithoutPropertiesAndWrittenBackAlike()
  {
    string section = Program.betw1(MapData.Tmx("Tower"), "<objectgroup name=\"objects\">", "</objectgroup>")[0];
    List<gobj1> objects = Program.read_objects1(section);
    Assert.Equal(new[] { ("sp_p_00", 12.0, 20.0), ("Tower", 100.0, 24.0) }, objects.Select(o => (o.name1, o.x1, o.y1)));
    Assert.Empty(objects[0].props1);
    Assert.Equal(new[] { new KeyValuePair<string, string>("sprite", "crate") }, objects[1].props1);
    string written = string.Join("\n", objects.Select((o, i) => o.tostring1(i + 1)));
    List<gobj1> again = Program.read_objects1(written);
    // Both sides are written with the same argument, 0, so the numbering used above plays no part
    // in the comparison.
    Assert.Equal(objects.Select(o => o.tostring1(0)), again.Select(o => o.tostring1(0)));
  }

  [Fact]
  public void CollidersAreWrittenAroundTheirCentreAndReadBack()
  {
    Point[] points = { P(0, 0), P(10, 0), P(10, 10) };
    string text = Program.clsn_tostr1(5, points);
    // The centre (6, 3) matches the mean of the points truncated, 20 / 3 and 10 / 3, and each
    // point is written minus that centre, so (0, 0) becomes -6,-3.
    Assert.Equal("<object id=\"5\" name=\"co_poly\" x=\"6\" y=\"3\">\n<polygon points=\"-6,-3 4,-3 4,7\"/>\n</object>", text);
    Assert.Equal(points, Assert.Single(Program.getcolls1(text)));
  }

  [Fact]
  public void SaveRenumbersObjectsAndWritesWhatIsReadBack()
  {
    string path = Path.Combine(MapData.Folder(), "saved.tmx");
    Fresh(8, 6, 4);
    Program.map1 = MapData.Tmx("Tower");
    Program.lay_bg1 = MapData.Layer(1);
    Program.lay_fg1 = MapData.Layer(2);
    Program.gobjs1.Add(new gobj1("wp_p_05", 1, 2));
    Program.gobjs1.Add(new gobj1("wp_p_07", 3, 4));
    Program.clsn1.Add(new[] { P(0, 0), P(8, 0), P(8, 8) });
    Program.save_to_file1(path);
    string map = File.ReadAllText(path);
    Assert.Equal(map, Program.map1);
    string[] data = Program.betw1(map, "compression=\"gzip\">", "</data>");
    Assert.Equal(MapData.Layer(1), Program.decodelayout1(data[0], 6));
    Assert.Equal(MapData.Layer(2), Program.decodelayout1(data[1], 6));
    string objects = Program.betw1(map, "<objectgroup name=\"objects\">", "</objectgroup>")[0];
    // The weapon objects are renumbered from 05, the lowest in their group, so 07 becomes 06.
    Assert.Equal(new[] { "wp_p_05", "wp_p_06" }, Program.read_objects1(objects).Select(o => o.name1));
    Assert.Contains("<object id=\"3\" name=\"co_poly\"", map);
    Assert.Equal(Program.clsn1, Program.getcolls1(Program.betw1(map, "<objectgroup name=\"collision\">", "</objectgroup>")[0]));
  }

  [Fact]
  public void SaveWritesEachLayerUnderItsOwnName()
  {
    string path = Path.Combine(MapData.Folder(), "saved.tmx");
    Fresh(8, 6, 4);
    string[] layers = Program.betw1(MapData.Tmx("Tower"), "<layer", "</layer>");
    Program.map1 = Program.rbetw1(MapData.Tmx("Tower"), "<layer", "</layer>", new[] { layers[1], layers[0] });
    Program.lay_bg1 = MapData.Layer(1);
    Program.lay_fg1 = MapData.Layer(2);
    Program.save_to_file1(path);
    string[] saved = Program.betw1(File.ReadAllText(path), "<layer", "</layer>");
    Assert.Contains("name=\"tile\"", saved[0]);
    // Layer 2, held in lay_fg1, lands in the layer named tile even though that layer now comes
    // first, so the data is matched by layer name and not by position.
    Assert.Equal(MapData.Layer(2), Program.decodelayout1(Program.betw1(saved[0], "gzip\">", "</data>")[0], 6));
    Assert.Equal(MapData.Layer(1), Program.decodelayout1(Program.betw1(saved[1], "gzip\">", "</data>")[0], 6));
  }

  [Theory]
  [InlineData(11, 0, 0)]
  [InlineData(22, 2, 1)]
  [InlineData(33, 4, 3)]
  [InlineData(13, 0, 3)]
  public void ResizeAlignsTheOldCellsAndShiftsCollidersAndObjects(int mode, int dx, int dy)
  {
    Fresh(8, 6, 4);
    Program.clsn1.Add(new[] { P(10, 10) });
    Program.gobjs1.Add(new gobj1("a", 20, 20));
    byte[,] m = MapData.Layer(1);
    // Growing 6 x 4 to 10 x 7 adds 4 columns and 3 rows. The mode's first digit places the columns
    // and its second the rows: 1 keeps the old cells at 0, 2 shifts them by half (4 / 2 = 2, 3 / 2
    // = 1), and 3 shifts them by all (4 and 3).
    byte[,] r = Program.resize_matrix1(m, 10, 7, mode);
    Assert.Equal(new[] { 7, 10 }, new[] { r.GetLength(0), r.GetLength(1) });
    Assert.Equal(m[3, 5], r[3 + dy, 5 + dx]);
    Assert.Equal(m.Cast<byte>().Sum(b => b), r.Cast<byte>().Sum(b => b));
    // Colliders and objects move by dx and dy cells of 4 px, which is half the 8 px tile.
    Assert.Equal(P(10 + dx * 4, 10 + dy * 4), Program.clsn1[0][0]);
    Assert.Equal((20.0 + dx * 4, 20.0 + dy * 4), (Program.gobjs1[0].x1, Program.gobjs1[0].y1));
  }

  [Fact]
  public void ShrinkingDropsTheCellsOutside()
  {
    Fresh(8, 6, 4);
    // Mode 33 shrinking 6 x 4 to 3 x 2 drops 3 columns and 2 rows from the start, so r[0, 0] is
    // m[2, 3] and r[1, 2] is m[3, 5].
    byte[,] r = Program.resize_matrix1(MapData.Layer(1), 3, 2, 33);
    Assert.Equal(new byte[] { MapData.Layer(1)[2, 3], MapData.Layer(1)[3, 5] }, new[] { r[0, 0], r[1, 2] });
  }

  [Fact]
  public void ObjectsAreNumberedFromTheLowestNumberOfTheirGroup()
  {
    Fresh();
    foreach (string n in new[] { "wp_p_05", "wp_p_03", "Empty", "wp_p_", "fp_1" }) Program.gobjs1.Add(new gobj1(n, 0, 0));
    Program.enumerate_objects1();
    // The wp_p_ objects, including the one with no number, are numbered in list order from 03, the
    // lowest in their group; Empty and fp_1 keep their names.
    Assert.Equal(new[] { "wp_p_03", "wp_p_04", "Empty", "wp_p_05", "fp_1" }, Program.gobjs1.Select(o => o.name1));
  }

  [Fact]
  public void SpritesAreInsertedAndRemovedInThePlistAndReloaded()
  {
    Fresh();
    string dir = MapData.Folder();
    string old = Environment.CurrentDirectory;
    // The plist is read here by its relative name, so the working folder is switched, and it is
    // restored in finally.
    Environment.CurrentDirectory = dir;
    try
    {
      var texture = new GraphABC.Picture("menuTexture.png");
      Program.insert_sprite1("box", 1, 2, 9, 6);
      Program.reload_sprites1(texture, File.ReadAllText("menuTexture.plist"));
      Assert.Equal(new[] { "box", "crate" }, Program.sprites1.Keys.OrderBy(k => k));
      // The expected 8 x 4 is 9 - 1 by 6 - 2, taken from the arguments to insert_sprite1.
      Assert.Equal(new Size(8, 4), Program.sprites1["box"].bmp.Size);
      string before = File.ReadAllText("menuTexture.plist");
      Program.remove_sprite1("nothing");
      Assert.Equal(before, File.ReadAllText("menuTexture.plist"));
      Program.remove_sprite1("crate");
      Program.reload_sprites1(texture, File.ReadAllText("menuTexture.plist"));
      Assert.Equal(new[] { "box" }, Program.sprites1.Keys);
    }
    finally
    {
      Environment.CurrentDirectory = old;
    }
  }

  [Fact]
  public void TheTextureIsCutIntoTilesAndThePaletteIsFifteenCellsOf33()
  {
    Fresh();
    using (Bitmap b = MapData.Tiles())
    {
      var cropped = new GraphABC.Picture(28, 28);
      // Copying from (1, 1) drops the texture's 1 px border and leaves 28 = 3 x 8 + 2 x 2 px of
      // tiles and gaps.
      cropped.CopyRect(new Rectangle(0, 0, 28, 28), new GraphABC.Picture(1, 1) { bmp = b }, new Rectangle(1, 1, 28, 28));
      GraphABC.Picture[] tiles = Program.explode1(cropped, 8);
      Assert.Equal(9, tiles.Length);
      Assert.All(tiles, t => Assert.Equal(new Size(8, 8), t.bmp.Size));
      Assert.Equal(Color.FromArgb(100, 100, 100).ToArgb(), tiles[5].GetPixel(7, 7).ToArgb());
      Program.tiles1 = cropped;
      GraphABC.Picture palette = Program.prepare_palette1();
      // The palette is 15 cells of 33 px in each direction: 15 x 33 = 495.
      Assert.Equal(new Size(495, 495), palette.bmp.Size);
    }
  }
}
