/*
 * A tile map editor for a map file with two tile layers, collision polygons and named objects. A
 * text menu first copies map.tmx and tiles.png between the working folder and named subfolders.
 * main1 then parses the map into the static fields below, registers the input handlers and runs a
 * polling loop that redraws only when need_redraw1 is set or a popup is fading. The handlers and
 * the loop share the fields, and the loop also opens text sub-editors when keys or clicks ask for
 * them. A save writes the edited values back into the loaded map text by replacing the text
 * between markers, so attributes the editor does not touch are kept. World pixels map to window
 * pixels by subtracting off_x1 - 450 and off_y1 - 300, which puts the camera point at the centre
 * of the 900x600 window.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using static GraphABC.GraphABC;
using static PABCSystem.PABCSystem;
using Picture = GraphABC.Picture;
using Point = System.Drawing.Point;

namespace Program1
{
  
  public class Program
  {
    /// <summary>
    /// Pressed state per key code, 256 entries. keydown1 sets an entry and keyup1 clears it, and
    /// the main loop polls entries such as 87, 83, 65 and 68, the W, S, A and D virtual key codes.
    /// </summary>
    public static bool[] keys1;
    
    /// <summary>
    /// Set by the handlers and by commands. The main loop clears it just before drawing, and while
    /// it is false and no popup is fading the loop only sleeps.
    /// </summary>
    public static bool need_redraw1;
    
    /// <summary>
    /// Collision polygons in world pixels, one array per collider. A one-point array is drawn as a
    /// small circle, and a left click in collision mode adds points to the last entry.
    /// </summary>
    public static List<Point[]> clsn1;
    
    /// <summary>
    /// Map objects in draw and save order. Saved ids start at 1 in this order.
    /// </summary>
    public static List<gobj1> gobjs1;
    
    /// <summary>
    /// The whole map text as last loaded or saved. save_to_file1 patches this text rather than
    /// writing a new file from scratch.
    /// </summary>
    public static string map1;
    
    /// <summary>
    /// Tileset image, with a 1 px border cut from every side after loading.
    /// </summary>
    public static Picture tiles1;
    
    /// <summary>
    /// Background tile ids by [row, column]. 0 is empty, and id n is drawn with tls1[n - 1].
    /// </summary>
    public static byte[,] lay_bg1;
    
    /// <summary>
    /// Foreground tile ids, kept the same way as lay_bg1 and drawn over it.
    /// </summary>
    public static byte[,] lay_fg1;
    
    /// <summary>
    /// Map width in tiles, read from the tilebg layer. The resize command changes it.
    /// </summary>
    public static int map_width1;
    
    /// <summary>
    /// Map height in tiles, read and changed like map_width1.
    /// </summary>
    public static int map_height1;
    
    /// <summary>
    /// Tile edge in pixels, from the first tilewidth attribute in the map text.
    /// </summary>
    public static int tile_size1;
    
    /// <summary>
    /// Frames cut from menuTexture.png, keyed by name without the .png extension. Objects whose
    /// "sprite" property matches a key are drawn with that frame.
    /// </summary>
    public static Dictionary<string, Picture> sprites1;
    
    /// <summary>
    /// Gradient drawn first on every frame. The object editor's light command swaps it between a
    /// day and a night version.
    /// </summary>
    public static Picture back1;
    
    /// <summary>
    /// Which gradient back1 holds: true for the day version.
    /// </summary>
    public static bool backday1;
    
    /// <summary>
    /// World x shown at the window's centre column, 450. The A and D keys change it by 15 px per
    /// pass.
    /// </summary>
    public static int off_x1;
    
    /// <summary>
    /// World y shown at the window's centre row, 300. The W and S keys change it by 15 px per pass.
    /// </summary>
    public static int off_y1;
    
    /// <summary>
    /// The E and Q keys raise and lower it by 0.01 per pass.
    /// </summary>
    public static double zoom1;
    
    /// <summary>
    /// Tile pictures from explode1, in row order of the tileset.
    /// </summary>
    public static Picture[] tls1;
    
    /// <summary>
    /// Toggled by P. While set, the palette is drawn and clicks pick tiles instead of painting.
    /// </summary>
    public static bool showpalette1;
    
    /// <summary>
    /// 495x495 overlay: the tileset scaled into a 15 by 15 grid of 33 px cells.
    /// </summary>
    public static Picture palette1;
    
    /// <summary>
    /// Tile id painted by the left button. 0 erases, because draw_layout1 skips id 0.
    /// </summary>
    public static int draw_idx1;
    
    /// <summary>
    /// Chooses the layer that painting and picking act on: true for lay_bg1. The L key toggles it.
    /// </summary>
    public static bool draw_in_bg1;
    
    /// <summary>
    /// Toggled by C. down1 checks inspector_mode1 first, so with both on, clicks act on objects.
    /// </summary>
    public static bool collision_mode1;
    
    /// <summary>
    /// Toggled by I. Clicks then select or add objects, and Shift with mouse movement drags them.
    /// </summary>
    public static bool inspector_mode1;
    
    /// <summary>
    /// Index in gobjs1 of the object the object editor should open, or -1. down1 sets it and the
    /// main loop opens the editor on its next pass.
    /// </summary>
    public static int inspector_id1;
    
    /// <summary>
    /// Text of the large message drawn while popup_visib1 is above 0.
    /// </summary>
    public static string popup_text1;
    
    /// <summary>
    /// Popup strength. Alpha is min(1, value) * 255 and each drawn frame takes 0.02 off, so from 1
    /// the popup fades over 50 frames.
    /// </summary>
    public static double popup_visib1;
    
    /// <summary>
    /// Win32 MessageBox with ANSI strings. fatalerror1 is its only caller here.
    /// </summary>
    [DllImport("User32.dll", EntryPoint = "MessageBox", CharSet = CharSet.Ansi)]
    public static extern int MessageBox(int h, string m, string c, int t);
    
    /// <summary>
    /// __InitModule__ must run first because init_globals1 already creates a Picture. init_globals1
    /// must finish before main1, whose code and handlers read every shared field.
    /// </summary>
    [STAThread]
    public static void Main()
    {
      __InitModule__();
      init_globals1();
      main1();
      GraphABC_implementation______.GraphABC_implementation______.__FinalizeModule__();
      PABCSystem_implementation______.PABCSystem_implementation______.__FinalizeModule__();
    }
    
    /// <summary>
    /// True when value lies between bound1 and bound2 inclusive, whichever bound is larger.
    /// </summary>
    public static bool inrange1(int value, int bound1, int bound2)
    {
      // Example: inrange1(5, 10, 0) swaps the bounds and is true. inrange1(10, 10, 10) is true as
      // well.
      if (bound1 < bound2) return value >= bound1 & value <= bound2; else return value >= bound2 & value <= bound1;
    }
    
    /// <summary>
    /// True when the window point (x, y) lies on the map, with the camera where it is now.
    /// </summary>
    public static bool onmap1(int x, int y)
    {
      // Example: with off_x1 = 450, window x = 0 is world x 0, the map's left edge. The valid
      // world range is 0 up to width times tile size minus 1.
      return inrange1(off_x1 + x - 450, 0, map_width1 * tile_size1 - 1) & inrange1(off_y1 + y - 300, 0, map_height1 * tile_size1 - 1);
    }
    
    /// <summary>
    /// Returns the texts between each non-overlapping start...end pair, in order. The end marker is
    /// searched for only after the start marker, and an unmatched start ends the scan. With no
    /// match the result is empty, so callers that index [0] need at least one match.
    /// </summary>
    public static string[] betw1(string text, string start, string end)
    {
      List<string> found = new List<string>();
      while (true)
      {
        int open=text.IndexOf(start);
        if (open == -1) break;
        int close=text.IndexOf(end, open + start.Length);
        if (close == -1) break;
        found.Add(text.Substring(open + start.Length, close - open - start.Length));
        // Cutting past the end marker keeps the pairs from overlapping. betw1("a[1]b[2]", "[",
        // "]") gives "1" and "2".
        text = text.Substring(close + end.Length);
      }

      return found.ToArray();
    }
    
    /// <summary>
    /// Replaces the text between each marker pair, in order, with the next entry of values, keeping
    /// the markers. It stops when values runs out or a marker is missing, so any further pairs are
    /// left as they are.
    /// </summary>
    public static string rbetw1(string text, string start, string end, string[] values)
    {
      int n=0;
      int pos=0;
      while (pos < text.Length & n < values.Length)
      {
        int open=text.IndexOf(start, pos);
        if (open == -1) break;
        int close=text.IndexOf(end, open + start.Length);
        if (close == -1) break;
        // Only the text between the markers changes, and the markers stay in place.
        text = text.Substring(0, open + start.Length) + values[n] + text.Substring(close);
        // The search goes on after the end marker, which has moved with the new text.
        pos = open + start.Length + values[n].Length + end.Length;
        n++;
      }

      return text;
    }
    
    /// <summary>
    /// Rescales through the Bitmap constructor that takes a target size, then draws the result into
    /// a new Picture. The temporary Graphics and Bitmap are disposed here, and the input picture is
    /// left unchanged.
    /// </summary>
    public static Picture setsize1(Picture pic, int w, int h)
    {
      Picture result;
      System.Drawing.Bitmap scaled=new System.Drawing.Bitmap(pic.bmp, w, h);
      result = new Picture(w, h);
      System.Drawing.Graphics graphics=System.Drawing.Graphics.FromImage(result.bmp);
      graphics.DrawImage(scaled, 0, 0);
      graphics.Dispose();
      scaled.Dispose();
      return result;
    }
    
    public static string trim1(string s)
    {
      // first and last are 1-based positions. Only spaces, tabs and '\n' are stripped. "  ab\n"
      // gives first = 3 and last = 4, so Substring(2, 2) = "ab". For "" or a string of only
      // whitespace the length becomes 0 and the result is "".
      int first=1;
      int last=s.Length;
      while (first <= s.Length && (s[first - 1] == ' ' | s[first - 1] == '\t' | s[first - 1] == '\n')) first++;
      while (last > first && (s[last - 1] == ' ' | s[last - 1] == '\t' | s[last - 1] == '\n')) last--;
      return s.Substring(first - 1, last - first + 1);
    }
    
    /// <summary>
    /// Vertical gradient: a row gets fr1 + (to1 - fr1) * row / y per channel, with integer division.
    /// With y = 600, row 300 is halfway.
    /// </summary>
    public static Picture gen_sky1(int x, int y, System.Drawing.Color fr1, System.Drawing.Color to1)
    {
      // The pen colour is changed here and stays at the last row's colour afterwards, so callers
      // set their own pen after calling this.
      Picture result=new Picture(x, y);
      for(int row=0; row<y; row++)
      {
        SetPenColor(RGB((byte)(fr1.R + (to1.R - fr1.R) * row / y), (byte)(fr1.G + (to1.G - fr1.G) * row / y), (byte)(fr1.B + (to1.B - fr1.B) * row / y)));
        result.Line(0, row, x, row);
      }        

      return result;
    }
    
    /// <summary>
    /// The window shrinks to 1x1 so only the box shows. Type 16 shows the error icon, and Halt(1)
    /// then stops the program, so code after a failed check never runs.
    /// </summary>
    public static void fatalerror1(string message)
    {
      SetWindowSize(1, 1);
      MessageBox(0, message, "Error", 16);
      PABCSystem.PABCSystem.Halt(1);
    }
    
    /// <summary>
    /// Reverses encodelayout1: Base64 text, then gzip data, then 4-byte tile entries. The caller
    /// trims the text first.
    /// </summary>
    public static byte[,] decodelayout1(string data, int width)
    {
      byte[,] result;
      byte[] bytes=Convert.FromBase64CharArray(data.ToCharArray(), 0, data.Length);
      System.IO.MemoryStream packed=new System.IO.MemoryStream(bytes);
      System.IO.MemoryStream unpacked=new System.IO.MemoryStream();
      System.IO.Compression.GZipStream gzip=new System.IO.Compression.GZipStream(packed, System.IO.Compression.CompressionMode.Decompress);
      byte[] buffer=new byte[4096];
      int count;
      while (true)
      {
        // Read returns 0 only at the end of the stream, so the loop collects the whole unpacked
        // layer.
        count = gzip.Read(buffer, 0, 4096);
        if (count == 0) break;
        unpacked.Write(buffer, 0, count);
      }

      bytes = unpacked.ToArray();
      // Each tile entry is 4 bytes and only the first byte of each is kept, so tile ids must fit
      // in a byte. Entries are row-major with width per row: with width = 100, entry 250 goes to
      // row 2, column 50. The row count comes from the data length.
      result = new byte[bytes.Length / 4 / width,width];
      for(int i=0; i<bytes.Length / 4; i++)
      result[i / width,i % width] = bytes[i * 4];

      return result;
    }
    
    /// <summary>
    /// Tiles per row and column are counted as Width / size and Height / size.
    /// </summary>
    public static Picture[] explode1(Picture pic, int size)
    {
      Picture[] result=new Picture[pic.Width / size * (pic.Height / size)];
      for(int row=0; row<pic.Height / size; row++)
      {
        for(int col=0; col<pic.Width / size; col++)
        {
          Picture tile=new Picture(size, size);
          // Tiles are read with a 2 px gap between neighbours. With size = 32, column 1 starts at
          // x = 34 and row 2 at y = 68. Tiles per row are counted as Width / size.
          tile.CopyRect(new System.Drawing.Rectangle(0, 0, size, size), pic, new System.Drawing.Rectangle(col * 2 + col * size, row * 2 + row * size, size, size));
          // Tiles are stored row by row, so layer id n is drawn with result[n - 1].
          result[col + row * (pic.Width / size)] = tile;
        }          
      }        

      return result;
    }
    
    /// <summary>
    /// Codes 73, 67, 80 and 76 (I, C, P and L) toggle modes here. Other keys, such as T, M and R,
    /// are acted on by the main loop through keys1.
    /// </summary>
    public static void keydown1(int k)
    {
      if (k == 73)
      {
        inspector_mode1 = !inspector_mode1;
        need_redraw1 = true;
      }
      
      if (k == 67)
      {
        collision_mode1 = !collision_mode1;
        need_redraw1 = true;
      }
      
      if (k == 80)
      {
        showpalette1 = !showpalette1;
        need_redraw1 = true;
      }
      
      if (k == 76)
      {
        draw_in_bg1 = !draw_in_bg1;
        need_redraw1 = true;
      }
      
      // Every key, toggles included, is also recorded for polling.
      keys1[k] = true;
    }
    
    /// <summary>
    /// Clearing the entry stops polled actions such as camera movement once the key is released.
    /// </summary>
    public static void keyup1(int k)
    {
      keys1[k] = false;
    }
    
    /// <summary>
    /// Draws only the cells near the window. The visible world rectangle gets a one-tile margin and
    /// is clamped to the map, then converted to cells. Example: tile 32 and off_x1 = 450 give left
    /// = max(0, -32) = 0 and right = min(width*32 - 32, 932), so columns 0 to 29 are drawn.
    /// </summary>
    public static void draw_layout1(byte[,] layer)
    {
      int left=PABCSystem.PABCSystem.Max(0, off_x1 - 450 - tile_size1);
      int top=PABCSystem.PABCSystem.Max(0, off_y1 - 300 - tile_size1);
      int right=PABCSystem.PABCSystem.Min(map_width1 * tile_size1 - tile_size1, left + 900 + tile_size1);
      int bottom=PABCSystem.PABCSystem.Min(map_height1 * tile_size1 - tile_size1, top + 900 + tile_size1);
      for(int row=top / tile_size1; row<=bottom / tile_size1; row++)
      {
        for(int col=left / tile_size1; col<=right / tile_size1; col++)
        {
          // Layer ids are 1-based, so 0 becomes -1 and is skipped as an empty cell.
          int tile=layer[row,col] - 1;
          if (tile < 0) continue; else tls1[tile].Draw(col * tile_size1 - off_x1 + 450, row * tile_size1 - off_y1 + 300);
        }

      }

    }
    
    /// <summary>
    /// Each object needs x, y and points attributes, because [0] is taken from every search. The
    /// object's x and y are added to each "px,py" pair, and pairs are split on single spaces.
    /// Example: x = 100, y = 50 and points "0,0 10,5" give (100,50) and (110,55).
    /// </summary>
    public static List<Point[]> getcolls1(string text)
    {
      List<Point[]> result=new List<Point[]>();
      string[] objects=betw1(text, "<object", "/object>");
      for(int i=0; i<objects.Length; i++)
      {
        string obj=objects[i];
        double x=StrToFloat(betw1(obj, "x=\"", "\"")[0]);
        double y=StrToFloat(betw1(obj, "y=\"", "\"")[0]);
        string points=betw1(obj, "points=\"", "\"")[0];
        string[] pairs=points.Split(' ');
        Point[] poly=new Point[pairs.Length];
        for(int j=0; j<pairs.Length; j++)
        {
          poly[j] = new Point(PABCSystem.PABCSystem.Round(StrToFloat(pairs[j].Split(',')[0]) + x), PABCSystem.PABCSystem.Round(StrToFloat(pairs[j].Split(',')[1]) + y));
        }            

        result.Add(poly);
      }        

      return result;
    }
    
    /// <summary>
    /// Colliders are drawn in blue, 3 px wide, with a transparent fill, shifted from world to
    /// window coordinates.
    /// </summary>
    public static void draw_colls1()
    {
      SetPenColor(System.Drawing.Color.Blue);
      SetPenWidth(3);
      SetBrushColor(System.Drawing.Color.Transparent);
      // down1 changes the colliders and objects on the window's thread, so both sides lock the
      // list while they use it.
      lock (clsn1)
      foreach (Point[] poly in clsn1)
      {
        Point[] screen=new Point[poly.Length];
        for(int i=0; i<poly.Length; i++)
        screen[i] = new Point(poly[i].X - off_x1 + 450, poly[i].Y - off_y1 + 300);

        // A collider with one point, such as one just made by a right click, is drawn as a circle
        // of radius 3.
        if (screen.Length > 1) Polygon(screen); else GraphABC.GraphABC.DrawCircle(screen[0].X, screen[0].Y, 3);
      }

    }
    
    /// <summary>
    /// The search resumes after the inserted text, so a new_text that contains old_text does not
    /// loop.
    /// </summary>
    public static string replaceall1(string text, string old_text, string new_text)
    {
      int pos=0;
      while (true)
      {
        int found=text.IndexOf(old_text, pos);
        if (found == -1) break;
        text = text.Substring(0, found) + new_text + text.Substring(found + old_text.Length);
        pos = found + new_text.Length;
      }

      return text;
    }
    
    /// <summary>
    /// Turns self-closing objects into the open and close form before parsing. An object with
    /// properties has its first "/&gt;" inside a property, so its chunk contains "&lt;properties"
    /// and stays as it is. A chunk such as ` id="1" x="1" y="2"` gets "&lt;/object&gt;" appended,
    /// rbetw1 writes it back as `&lt;object id="1" x="1" y="2"&lt;/object&gt;/&gt;`, and
    /// replaceall1 then drops the "/&gt;".
    /// </summary>
    public static List<gobj1> read_objects1(string text)
    {
      List<gobj1> result;
      string[] chunks=betw1(text, "<object", "/>");
      for(int i=0; i<chunks.Length; i++)
      if (!chunks[i].Contains("<properties")) chunks[i]+="</object>";

      text = rbetw1(text, "<object", "/>", chunks);
      text = replaceall1(text, "</object>/>", "</object>");
      result = new List<gobj1>();
      string[] objects=betw1(text, "<object", "/object>");
      foreach (string chunk in objects)
      {
        // Name, x and y come from the first matching attribute in the chunk, so an object needs
        // all three.
        gobj1 obj=new gobj1(betw1(chunk, "name=\"", "\"")[0], StrToFloat(betw1(chunk, "x=\"", "\"")[0]), StrToFloat(betw1(chunk, "y=\"", "\"")[0]));
        // Each property needs a name and a value attribute. Order is kept and duplicate names
        // stay.
        foreach (string prop in betw1(chunk, "<property", "/>"))
        {
          obj.props1.Add(new KeyValuePair<string, string>(betw1(prop, "name=\"", "\"")[0], betw1(prop, "value=\"", "\"")[0]));
        }

        result.Add(obj);
      }

      return result;
    }
    
    /// <summary>
    /// Index of the first pair with the given key, or -1.
    /// </summary>
    public static int pairinlist1(List<KeyValuePair<string, string>> list, string key)
    {
      for(int i=0; i<list.Count; i++)
      if (list[i].Key == key) return i;

      return -1;
    }
    
    /// <summary>
    /// Objects are drawn in list order, under the same lock that down1 takes.
    /// </summary>
    public static void draw_objs1()
    {
      SetBrushColor(ARGB(50, 0, 0, 0));
      SetFontColor(System.Drawing.Color.Red);
      SetPenWidth(2);
      SetPenColor(System.Drawing.Color.Red);
      lock (gobjs1)
      foreach (gobj1 obj in gobjs1)
      {
        int sx=PABCSystem.PABCSystem.Round(obj.x1 - off_x1 + 450);
        int sy=PABCSystem.PABCSystem.Round(obj.y1 - off_y1 + 300);
        // Objects more than 50 px outside the 900x600 window are skipped.
        if (!inrange1(sx, -50, 950) | !inrange1(sy, -50, 650)) continue;
        int w=TextWidth(obj.name1);
        int h=TextHeight(obj.name1);
        int sprite=pairinlist1(obj.props1, "sprite");
        // A "sprite" property with no matching frame in sprites1 draws only the label box.
        if (sprite > -1 && sprites1.ContainsKey(obj.props1[sprite].Value))
        {
          Picture pic=sprites1[obj.props1[sprite].Value];
          pic.Draw(sx - pic.Width / 2, sy - pic.Height / 2);
        }
        
        // Translucent box with 5 px padding around the measured name text.
        Rectangle(sx - w / 2 - 5, sy - h / 2 - 5, sx + w / 2 + 5, sy + h / 2 + 5);
        DrawTextCentered(sx, sy, obj.name1);
      }

    }
    
    /// <summary>
    /// Lines are shifted by the camera offset modulo cell, so they fall on tile edges. off_x1 = 500
    /// and cell 32 give (50 % 32) = 18, and a line at x = -18 is world x 32. A negative remainder
    /// works too: off_x1 = 440 gives -10 and lines at x = 10, 42 and so on.
    /// </summary>
    public static void draw_grid1(int cell)
    {
      SetPenColor(System.Drawing.Color.Gray);
      SetPenWidth(1);
      for(int i=0; i<=WindowWidth() / cell; i++)
      Line(i * cell - (off_x1 - 450) % cell, 0, i * cell - (off_x1 - 450) % cell, WindowHeight());

      for(int j=0; j<=WindowHeight() / cell; j++)
      Line(0, j * cell - (off_y1 - 300) % cell, WindowWidth(), j * cell - (off_y1 - 300) % cell);

    }
    
    /// <summary>
    /// The tileset is scaled into 495x495 with a 33 px yellow grid of 15 by 15 cells. This matches
    /// down1's cell-to-id rule, x / 33 + y / 33 * 15 + 1.
    /// </summary>
    public static Picture prepare_palette1()
    {
      SetPenColor(System.Drawing.Color.Yellow);
      SetBrushColor(System.Drawing.Color.Transparent);
      Picture result=new Picture(495, 495);
      result.Clear(ARGB(200, 0, 0, 0));
      result.CopyRect(new System.Drawing.Rectangle(0, 0, 495, 495), setsize1(tiles1, 495, 495), new System.Drawing.Rectangle(0, 0, 495, 495));
      for(int row=0; row<=14; row++)
      {
        for(int col=0; col<=14; col++)
        result.Rectangle(col * 33, row * 33, col * 33 + 33, row * 33 + 33);
      }        

      return result;
    }
    
    /// <summary>
    /// Returns (collider, point) for the first point closer than 10 px to the world point a, as
    /// squared distance under 100, or (-1, -1). Earlier colliders win where points overlap.
    /// </summary>
    public static KeyValuePair<int, int> point_idx1(Point a)
    {
      for(int b=0; b<clsn1.Count; b++)
      {
        for(int c=0; c<clsn1[b].Length; c++)
        if (PABCSystem.PABCSystem.Sqr(a.X - clsn1[b][c].X) + PABCSystem.PABCSystem.Sqr(a.Y - clsn1[b][c].Y) < PABCSystem.PABCSystem.Sqr(10)) return new KeyValuePair<int, int>(b, c);
      }        

      return new KeyValuePair<int, int>(-1, -1);
    }
    
    /// <summary>
    /// The hit box estimates the label box in world pixels: 9 px per character, 18 px height and 5
    /// px padding. "Empty" gives w = 45, so x within Round(obj.x1) ± 27. The first match in list
    /// order wins.
    /// </summary>
    public static int object_idx1(Point p)
    {
      for(int i=0; i<gobjs1.Count; i++)
      {
        gobj1 obj=gobjs1[i];
        int w=obj.name1.Length * 9;
        int h=18;
        if (inrange1(p.X, PABCSystem.PABCSystem.Round(obj.x1) - w / 2 - 5, PABCSystem.PABCSystem.Round(obj.x1) + w / 2 + 5) & inrange1(p.Y, PABCSystem.PABCSystem.Round(obj.y1) - h / 2 - 5, PABCSystem.PABCSystem.Round(obj.y1) + h / 2 + 5)) return i;
      }        

      return -1;
    }
    
    /// <summary>
    /// Clicks are handled in order of priority: object mode, then collision mode, then the palette
    /// pick, then picking from the map. Only one branch runs.
    /// </summary>
    public static void down1(int x, int y, int button)
    {
      if (inspector_mode1)
      {
        int hit=object_idx1(new Point(x + off_x1 - 450, y + off_y1 - 300));
        // A click on empty space adds an "Empty" object there. A hit only records the index, and
        // the main loop then opens the object editor.
        if (hit == -1) lock (gobjs1) gobjs1.Add(new gobj1("Empty", x + off_x1 - 450, y + off_y1 - 300)); else inspector_id1 = hit;
        need_redraw1 = true;
      }
      else
      if (collision_mode1)
      {
        KeyValuePair<int, int> point=point_idx1(new Point(x + off_x1 - 450, y + off_y1 - 300));
        lock (clsn1)
        if (button == 1)
        {
          // A left click on empty space extends the last collider, so a collider must exist first.
          // A right click on empty space creates one.
          if (point.Key == -1)
          {
            List<Point> points=clsn1[clsn1.Count - 1].ToList<Point>();
            points.Add(new Point(x + off_x1 - 450, y + off_y1 - 300));
            clsn1[clsn1.Count - 1] = points.ToArray();
          }
          else
          {
            List<Point> points=clsn1[point.Key].ToList<Point>();
            points.RemoveAt(point.Value);
            // Removing a collider's last point removes the collider, so no empty arrays are kept.
            if (points.Count == 0) clsn1.RemoveAt(point.Key); else clsn1[point.Key] = points.ToArray();
          }
          
        }
        else
        if (button == 2)
        if (point.Key == -1)
        clsn1.Add(new Point[]{new Point(x + off_x1 - 450, y + off_y1 - 300)}); else
        {
          // A right click on a point deletes its whole collider.
          clsn1.RemoveAt(point.Key);
        }
        
        need_redraw1 = true;
      }
      else
      if (showpalette1 & x < 495 & y < 495)
      {
        // Example: a click at (70, 40) picks cell 2 in row 1, id 2 + 15 + 1 = 18. The palette then
        // closes.
        draw_idx1 = x / 33 + y / 33 * 15 + 1;
        showpalette1 = false;
        need_redraw1 = true;
      }
      else
      if (showpalette1 & button == 1 & onmap1(x, y))
      {
        // A click outside the open palette picks the tile under the cursor from the current layer,
        // where the cursor is on the map.
        if (draw_in_bg1) draw_idx1 = lay_bg1[(off_y1 + y - 300) / tile_size1,(off_x1 + x - 450) / tile_size1]; else draw_idx1 = lay_fg1[(off_y1 + y - 300) / tile_size1,(off_x1 + x - 450) / tile_size1];
        need_redraw1 = true;
      }
    }
    
    /// <summary>
    /// Key 16 is Shift. The hit test uses the cursor's own position, so an object follows only
    /// while the cursor stays inside its box.
    /// </summary>
    public static void move1(int x, int y, int button)
    {
      if (keys1[16] & inspector_mode1)
      {
        int hit=object_idx1(new Point(x + off_x1 - 450, y + off_y1 - 300));
        if (hit > -1)
        {
          gobjs1[hit].x1 = x + off_x1 - 450;
          gobjs1[hit].y1 = y + off_y1 - 300;
          need_redraw1 = true;
        }
        
      }
      else
      {
        // Painting needs the left button and works only outside object mode.
        if (button != 1 | inspector_mode1) return;
        // Holding the left button paints draw_idx1 into the cell under the cursor: row = world y /
        // tile size, column = world x / tile size. Outside the map nothing is painted.
        if (!onmap1(x, y)) return;
        if (draw_in_bg1) lay_bg1[(off_y1 + y - 300) / tile_size1,(off_x1 + x - 450) / tile_size1] = (byte)draw_idx1; else lay_fg1[(off_y1 + y - 300) / tile_size1,(off_x1 + x - 450) / tile_size1] = (byte)draw_idx1;
        need_redraw1 = true;
      }
    }
    
    /// <summary>
    /// The new grid starts as all zeros (empty). Cells that fall outside it after the shift are
    /// dropped, and shrinking with centre or end alignment gives a negative shift.
    /// </summary>
    public static byte[,] resize_matrix1(byte[,] layer, int w, int h, int mode)
    {
      byte[,] result;
      int old_width=layer.GetUpperBound(1) + 1;
      int old_height=layer.GetUpperBound(0) + 1;
      // mode has two digits: the tens align X and the units align Y, where 1 = start, 2 = centre
      // and 3 = end. Example: old width 10, new width 20 and tens digit 2 give dx = 5, so old
      // column 0 lands in column 5.
      int dx=mode / 10;
      int dy=mode % 10;
      switch (dx)
      {
        case 1: 
          dx = 0;
          
          break;
        case 2: 
          dx = w / 2 - old_width / 2;
          
          break;
        case 3: 
          dx = w - old_width;
          
          break;
      }
      
      switch (dy)
      {
        case 1: 
          dy = 0;
          
          break;
        case 2: 
          dy = h / 2 - old_height / 2;
          
          break;
        case 3: 
          dy = h - old_height;
          
          break;
      }
      
      // result is [h, w], the same row-first order the layers use.
      result = new byte[h,w];
      for(int row=0; row<old_height; row++)
      {
        for(int col=0; col<old_width; col++)
        if (inrange1(row + dy, 0, h - 1) & inrange1(col + dx, 0, w - 1)) result[row + dy,col + dx] = layer[row,col];
      }        

      // Collider and object positions move by the cell shift times half the tile size. The resize
      // command calls this once per layer, so they move twice, by the full tile distance. With
      // tile 32 and dx = 5 that is 80 px per call and 160 px in total, the width of the 5 cells
      // the tiles moved.
      dx *= tile_size1 / 2;
      dy *= tile_size1 / 2;
      lock (clsn1)
      foreach (Point[] pts in clsn1)
      {
        for(int i=0; i<pts.Length; i++)
        pts[i] = new Point(pts[i].X + dx, pts[i].Y + dy);

      }

      lock (gobjs1)
      foreach (gobj1 obj in gobjs1)
      {
        obj.x1 = obj.x1 + dx;
        obj.y1 = obj.y1 + dy;
      }

      return result;
    }
    
    /// <summary>
    /// The plist text is cut to just past the frames key. Each "&lt;key&gt;" to "&lt;/dict&gt;"
    /// chunk then starts with a frame name. Chunks without "frame" are skipped, and the dictionary
    /// is cleared first so it matches the file after every edit.
    /// </summary>
    public static void reload_sprites1(Picture a, string b)
    {
      b = b.Substring(b.IndexOf("<key>frames</key>") + 20);
      string[] c=betw1(b, "<key>", "</dict>");
      sprites1.Clear();
      foreach (string d in c)
      {
        if (!d.Contains("frame")) continue;
        // The first "{{...}}" holds the frame rectangle, "{{x,y},{w,h}}". With the braces removed
        // it splits into x, y, w and h.
        string e=betw1(d, "{{", "}}")[0];
        e = replaceall1(e, "{", "");
        e = replaceall1(e, "}", "");
        string[] f=e.Split(',');
        int h=StrToInt(f[0]);
        int i=StrToInt(f[1]);
        int j=StrToInt(f[2]);
        int k=StrToInt(f[3]);
        Picture l=new Picture(j, k);
        l.CopyRect(new System.Drawing.Rectangle(0, 0, j, k), a, new System.Drawing.Rectangle(h, i, j, k));
        // The name is the text before the first '<' minus 4 characters, dropping ".png".
        // "gun.png</key>" gives "gun". A name found twice makes Dictionary.Add throw.
        sprites1.Add(d.Substring(0, d.IndexOf('<') - 4), l);
      }

    }
    
    /// <summary>
    /// Samples every 10th pixel across and down, averages each channel and returns the inverse of
    /// the average. An average of (200, 100, 0) gives (55, 155, 255).
    /// </summary>
    public static System.Drawing.Color getbackcolor1(Picture a)
    {
      int b=0;
      int c=0;
      int d=0;
      int e=a.Width / 10 * (a.Height / 10);
      for(int f=0; f<a.Height / 10; f++)
      {
        for(int g=0; g<a.Width / 10; g++)
        {
          System.Drawing.Color h=a.GetPixel(g * 10, f * 10);
          b += h.R;
          c += h.G;
          d += h.B;
        }
        
      }

      return RGB((byte)(255 - b / e), (byte)(255 - c / e), (byte)(255 - d / e));
    }
    
    /// <summary>
    /// The side whose size-to-box ratio is larger is set to the box, and the other side keeps the
    /// aspect ratio. The sprite manager uses this to fit previews into 100x100 cells.
    /// </summary>
    public static Point propresize1(Point box, Point size)
    {
      // Fits the proportions of size into box: box (100,100) and size (200,50) give (100,25).
      if ((double)size.X / (double)box.X > (double)size.Y / (double)box.Y) return new Point(box.X, PABCSystem.PABCSystem.Round((double)size.Y / (double)size.X * box.X)); else return new Point(PABCSystem.PABCSystem.Round((double)size.X / (double)size.Y * box.Y), box.Y);
    }
    
    public static void textout1(int x, int y, int r, string s)
    {
      // Rotation works by moving the coordinate origin to (x, y) and turning it, so the text is
      // centred at (0, 0).
      SetCoordinateOrigin(x, y);
      SetCoordinateAngle(r);
      DrawTextCentered(0, 0, 0, 0, s);
      // Origin and angle are reset, so later drawing is not rotated.
      SetCoordinateOrigin(0, 0);
      SetCoordinateAngle(0.0);
    }

    /// <summary>
    /// True only for a non-empty string of digits. "12" gives true, and "" and "-1" give false. The
    /// sprite manager uses it to tell page numbers from commands.
    /// </summary>
    public static bool isnumber1(string a)
    {
      for(int b=1; b<=a.Length; b++)
      if (!PABCSystem_implementation______.PABCSystem_implementation______.IsDigit(a[b - 1])) return false;
      return !(a.Length == 0);
    }
    
    public static void remove_sprite1(string a)
    {
      string b=PABCSystem.PABCSystem.ReadAllText("menuTexture.plist");
      // The entry runs from "<key>name.png</key>" to the next "</dict>", whose 7 characters are
      // cut too. If either marker is missing the file is not changed.
      int c=b.IndexOf("<key>" + a + ".png</key>");
      if (c == -1) return;
      int d=b.IndexOf("</dict>", c);
      if (d == -1) return;
      b = b.Substring(0, c) + b.Substring(d + 7);
      PABCSystem.PABCSystem.WriteAllText("menuTexture.plist", b);
    }
    
    /// <summary>
    /// Adds a frame with corners (x1, y1) and (x2, y2) in the same layout reload_sprites1 reads. It
    /// goes right after the "&lt;dict&gt;" that follows the frames key, so it becomes the first
    /// frame. 10, 20, 50, 60 give the frame {{10,20},{40,40}}.
    /// </summary>
    public static void insert_sprite1(string a, int x1, int y1, int x2, int y2)
    {
      string b=PABCSystem.PABCSystem.ReadAllText("menuTexture.plist");
      int c=b.IndexOf("<key>frames</key>");
      c = b.IndexOf("<dict>", c) + 6;
      string d="\n\t<key>" + a + ".png</key>\n\t<dict>\n\t<key>frame</key>\n\t<string>{{" + x1 + "," + y1 + "},{" + (x2 - x1) + "," + (y2 - y1) + "}}</string>\n\t<key>offset</key>\n\t<string>{0,0}</string>\n\t<key>rotated</key>\n\t<false/>\n\t<key>sourceColorRect</key>\n\t<string>{{0,0},{" + (x2 - x1) + "," + (y2 - y1) + "}}</string>\n\t<key>sourceSize</key>\n\t<string>{" + (x2 - x1) + "," + (y2 - y1) + "}</string>\n\t</dict>";
      b = b.Substring(0, c) + d + b.Substring(c);
      PABCSystem.PABCSystem.WriteAllText("menuTexture.plist", b);
    }
    
    /// <summary>
    /// The points are copied first, so the collider in clsn1 is not changed.
    /// </summary>
    public static string clsn_tostr1(int a, Point[] b)
    {
      Point[] copy=new Point[b.Length];
      System.Array.ConstrainedCopy(b, 0, copy, 0, copy.Length);
      b = copy;
      int c=0;
      int d=0;
      string e="";
      foreach (Point f in b)
      {
        c += PABCSystem.PABCSystem.Round(f.X);
        d += PABCSystem.PABCSystem.Round(f.Y);
      }

      // c and d are the integer centroid. Points are written relative to it, and getcolls1 adds x
      // and y back, so the integer points come back the same. (0,0), (10,0), (10,10) give c = 6
      // and d = 3 and the points "-6,-3 4,-3 4,7".
      c /= b.Length;
      d /= b.Length;
      foreach (Point g in b)
      {
        e += PABCSystem.PABCSystem.Concat(PABCSystem.PABCSystem.Round(g.X - c) + ",", PABCSystem.PABCSystem.Round(g.Y - d)) + " ";
      }

      e = e.Substring(0, e.Length - 1);
      return "<object id=\"" + a + "\" name=\"co_poly\" x=\"" + c + "\" y=\"" + d + "\">\n" + "<polygon points=\"" + e + "\"/>\n" + "</object>";
    }
    
    /// <summary>
    /// Renumbers names that end in digits. The first pass finds the smallest suffix for each base
    /// name, stored as "1" plus the digits so leading zeros survive: "00" becomes 100. The second
    /// pass gives each object with that base the next number in list order and drops the leading 1.
    /// "wp_p_00" and "wp_p_05" become "wp_p_00" and "wp_p_01".
    /// </summary>
    public static void enumerate_objects1()
    {
      List<string> a=new List<string>();
      List<int> b=new List<int>();
      lock (gobjs1)
      foreach (gobj1 c in gobjs1)
      {
        string d=c.name1;
        string e="";
        while (d.Length > 0 && char.IsDigit(d[d.Length - 1]))
        {
          e = d[d.Length - 1] + e;
          d = d.Substring(0, d.Length - 1);
        }

        // Names without trailing digits add no base in this pass. In the second pass, a bare name
        // is still renumbered if another object shares its base and has digits.
        if (e.Length == 0) continue;
        if (!a.Contains(d))
        {
          a.Add(d);
          b.Add(StrToInt("1" + e));
        }
        else
        {
          int f=StrToInt("1" + e);
          b[a.IndexOf(d)] = PABCSystem.PABCSystem.Min(b[a.IndexOf(d)], f);
        }
        
      }

      for(int c=0; c<gobjs1.Count; c++)
      {
        string d=gobjs1[c].name1;
        while (d.Length > 0 && char.IsDigit(d[d.Length - 1]))
        d = d.Substring(0, d.Length - 1);
        if (!a.Contains(d)) continue;
        gobjs1[c].name1 = d + b[a.IndexOf(d)].ToString().Substring(1);
        b[a.IndexOf(d)] = b[a.IndexOf(d)] + 1;
      }        

    }
    
    /// <summary>
    /// Each cell becomes the first byte of a 4-byte entry and the other three bytes stay 0, row by
    /// row. This is the form decodelayout1 reads.
    /// </summary>
    public static string encodelayout1(byte[,] a)
    {
      byte[] b=new byte[(a.GetUpperBound(0) + 1) * (a.GetUpperBound(1) + 1) * 4];
      int c=0;
      for(int d=0; d<=a.GetUpperBound(0); d++)
      {
        for(int e=0; e<=a.GetUpperBound(1); e++)
        {
          b[c] = a[d,e];
          c += 4;
        }
        
      }

      System.IO.MemoryStream f=new System.IO.MemoryStream(b);
      System.IO.MemoryStream g=new System.IO.MemoryStream();
      System.IO.Compression.GZipStream h=new System.IO.Compression.GZipStream(g, System.IO.Compression.CompressionMode.Compress);
      f.CopyTo(h);
      // Disposing the gzip stream writes its remaining data before g is read, so ToArray gets
      // complete gzip data.
      h.Dispose();
      b = g.ToArray();
      return Convert.ToBase64String(b);
    }
    
    /// <summary>
    /// Object names are renumbered first. Width and height are then set in the map text and in each
    /// layer, the two layers' data and both object groups are replaced, and the file is written.
    /// map1 then holds the new text, so the next save starts from it.
    /// </summary>
    public static void save_to_file1(string a)
    {
      enumerate_objects1();
      string b=map1;
      // With one value, rbetw1 changes only the first match in the text.
      b = rbetw1(b, "width=\"", "\"", new string[]{map_width1 + ""});
      b = rbetw1(b, "height=\"", "\"", new string[]{map_height1 + ""});
      string[] c=betw1(b, "<layer", "</layer>");
      for(int i=0; i<c.Length; i++)
      {
        c[i] = rbetw1(c[i], "width=\"", "\"", new string[]{map_width1 + ""});
        c[i] = rbetw1(c[i], "height=\"", "\"", new string[]{map_height1 + ""});
      }        

      // Only the text inside each layer's data element is replaced; the rest of the map text is
      // kept.
      // As in the loader, the layers may come in either order: tilebg is found by its name.
      int k=c[0].IndexOf("name=\"tilebg\"") == -1 ? 1 : 0;
      c[k] = rbetw1(c[k], "<data encoding=\"base64\" compression=\"gzip\">", "</data>", new string[]{encodelayout1(lay_bg1)});
      c[1 - k] = rbetw1(c[1 - k], "<data encoding=\"base64\" compression=\"gzip\">", "</data>", new string[]{encodelayout1(lay_fg1)});
      b = rbetw1(b, "<layer", "</layer>", c);
      // Objects take ids from 1, and colliders continue from the next number, so ids do not repeat
      // across the two groups.
      int d=1;
      string e="\n";
      lock (gobjs1)
      foreach (gobj1 obj in gobjs1)
      {
        e += obj.tostring1(d) + "\n";
        d++;
      }

      // The whole objects group is rewritten from gobjs1, so objects deleted in the editor
      // disappear from the file.
      b = rbetw1(b, "<objectgroup name=\"objects\">", "</objectgroup>", new string[]{e});
      string f="\n";
      lock (clsn1)
      foreach (Point[] pts in clsn1)
      {
        f += clsn_tostr1(d, pts) + "\n";
        d++;
      }

      b = rbetw1(b, "<objectgroup name=\"collision\">", "</objectgroup>", new string[]{f});
      PABCSystem.PABCSystem.WriteAllText(a, b);
      map1 = b;
    }
    
    public static void main1()
    {
      SetFontSize(12);
      SetFontColor(System.Drawing.Color.Red);
      // The 900x600 size gives the 450 and 300 centre used in all coordinate conversions.
      SetWindowSize(900, 600);
      back1 = gen_sky1(WindowWidth(), WindowHeight(), RGB(0, 162, 232), RGB(153, 217, 234));
      SetWindowCaption("Mini Militia Map Editor by veltaNix");
      Window().IsFixedSize = true;
      CenterWindow();
      // With drawing locked, frames appear only on Redraw, so partly drawn frames are never shown.
      LockDrawing();
      SetBrushColor(System.Drawing.Color.Transparent);
      SetGraphABCIO();
      while (true)
      {
        gen_sky1(WindowWidth(), WindowHeight(), RGB(255, 255, 255), RGB(100, 100, 100)).Draw(0, 0);
        // The map library is the set of subfolders of the current folder, listed by the name after
        // the last backslash.
        List<string> dirs=System.IO.Directory.EnumerateDirectories(PABCSystem.PABCSystem.GetCurrentDir()).ToList<string>();
        string list="";
        for(int i=0; i<dirs.Count; i++)
        list += dirs[i].Substring(dirs[i].LastIndexOf('\\') + 1) + "\n";

        if (PABCSystem.PABCSystem.FileExists("map.tmx")) list += "\nDate of the last map change: " + System.IO.File.GetLastWriteTime("map.tmx") + "\n"; else list += "\nWARNING! there is no map loaded in the workspace, do it with \"import\" command\n";
        TextOut(10, 10, "Map manager\n     export [name]  -  save map to library\n     import [name]  -  load map into workspace\n     delete [name]  -  exclude map from library\n     hit ENTER (without command input) to edit map in workspace\n\nMaps in library:\n" + list);
        Redraw();
        string[] cmd=PABCSystem.PABCSystem.ReadString().Split(' ');
        // An empty line leaves the menu and starts the editor. Other commands split into words on
        // single spaces.
        if (cmd[0] == "") break;
        if (cmd[0] == "export")
        {
          // Export creates the folder and copies both workspace files into it, overwriting older
          // copies.
          PABCSystem.PABCSystem.MkDir(PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1]);
          System.IO.File.Copy(PABCSystem.PABCSystem.GetCurrentDir() + "\\map.tmx", PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1] + "\\map.tmx", true);
          System.IO.File.Copy(PABCSystem.PABCSystem.GetCurrentDir() + "\\tiles.png", PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1] + "\\tiles.png", true);
        }
        else
        if (cmd[0] == "import")
        {
          System.IO.File.Copy(PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1] + "\\map.tmx", PABCSystem.PABCSystem.GetCurrentDir() + "\\map.tmx", true);
          System.IO.File.Copy(PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1] + "\\tiles.png", PABCSystem.PABCSystem.GetCurrentDir() + "\\tiles.png", true);
        }
        else
        if (cmd[0] == "delete")
        {
          System.IO.File.Delete(PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1] + "\\map.tmx");
          System.IO.File.Delete(PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1] + "\\tiles.png");
          // The folder is removed only after both files in it are deleted.
          PABCSystem.PABCSystem.RmDir(PABCSystem.PABCSystem.GetCurrentDir() + "\\" + cmd[1] + "\\");
        }
        
      }

      SetConsoleIO();
      gen_sky1(WindowWidth(), WindowHeight(), RGB(255, 255, 255), RGB(150, 150, 150)).Draw(0, 0);
      TextOut(15, 15, "Loading...");
      Redraw();
      if (!PABCSystem.PABCSystem.FileExists("map.tmx")) fatalerror1("There is no \"map.tmx\" file (place it in app folder)");
      if (!PABCSystem.PABCSystem.FileExists("tiles.png")) fatalerror1("There is no \"tiles.png\" file (place it in app folder)");
      map1 = PABCSystem.PABCSystem.ReadAllText("map.tmx");
      tiles1 = new Picture("tiles.png");
      // One pixel is cut from every side, so the picture shrinks by 2 in each direction before it
      // is checked, shown in the palette and split into tiles.
      Picture a=new Picture(tiles1.Width - 2, tiles1.Height - 2);
      a.CopyRect(new System.Drawing.Rectangle(0, 0, tiles1.Width - 2, tiles1.Height - 2), tiles1, new System.Drawing.Rectangle(1, 1, tiles1.Width - 2, tiles1.Height - 2));
      tiles1 = a;
      palette1 = prepare_palette1();
      // The tileset must be square after trimming.
      if (tiles1.Width != tiles1.Height) fatalerror1("Wrong texture file");
      if (map1.IndexOf("tilewidth=\"") == -1) fatalerror1("There is no information about tile size");
      tile_size1 = StrToInt(betw1(map1, "tilewidth=\"", "\"")[0]);
      // There must be exactly two layers. After the swap, b[0] is the tilebg (background) layer
      // and b[1] must be named tile.
      string[] b=betw1(map1, "<layer", "/layer>");
      if (b.Length != 2) fatalerror1("Wrong map file");
      if (b[0].IndexOf("name=\"tilebg\"") == -1) PABCSystem.PABCSystem.Swap<string>(ref b[0], ref b[1]);
      if (b[0].IndexOf("name=\"tilebg\"") == -1 | b[1].IndexOf("name=\"tile\"") == -1) fatalerror1("Map file does not contain the required sections");
      if (b[0].IndexOf("width=\"") == -1 | b[0].IndexOf("height=\"") == -1) fatalerror1("There is no information about map size");
      // Map size comes from the first width and height attributes of the background layer.
      map_width1 = StrToInt(betw1(b[0], "width=\"", "\"")[0]);
      map_height1 = StrToInt(betw1(b[0], "height=\"", "\"")[0]);
      string c=trim1(betw1(b[0], "<data encoding=\"base64\" compression=\"gzip\">", "</data>")[0]);
      string d=trim1(betw1(b[1], "<data encoding=\"base64\" compression=\"gzip\">", "</data>")[0]);
      lay_bg1 = decodelayout1(c, map_width1);
      lay_fg1 = decodelayout1(d, map_width1);
      tls1 = explode1(tiles1, tile_size1);
      // The map must have exactly one collision group and exactly one objects group.
      if (betw1(map1, "<objectgroup name=\"collision\">", "</objectgroup>").Length != 1) fatalerror1("Wrong collision section");
      clsn1 = getcolls1(betw1(map1, "<objectgroup name=\"collision\">", "</objectgroup>")[0]);
      if (betw1(map1, "<objectgroup name=\"objects\">", "</objectgroup>").Length != 1) fatalerror1("Wrong objects section");
      gobjs1 = read_objects1(betw1(map1, "<objectgroup name=\"objects\">", "</objectgroup>")[0]);
      if (!PABCSystem.PABCSystem.FileExists("menuTexture.png")) fatalerror1("There is no \"menuTexture.png\" file (apk/assets/sd/menuTexture.png)");
      if (!PABCSystem.PABCSystem.FileExists("menuTexture.plist")) fatalerror1("There is no \"menuTexture.plist\" file (apk/assets/sd/menuTexture.plist)");
      reload_sprites1(new Picture("menuTexture.png"), PABCSystem.PABCSystem.ReadAllText("menuTexture.plist"));
      // Handlers are registered only after all state is loaded, so clicks and keys never act on
      // empty layers or tiles.
      GraphABC.GraphABC.OnKeyDown += keydown1;
      GraphABC.GraphABC.OnKeyUp += keyup1;
      GraphABC.GraphABC.OnMouseDown += down1;
      GraphABC.GraphABC.OnMouseMove += move1;
      // The help screen stays until some input sets need_redraw1, because the loop only sleeps
      // until then.
      gen_sky1(WindowWidth(), WindowHeight(), RGB(0, 0, 40), RGB(0, 64, 128)).Draw(0, 0);
      DrawTextCentered(450, 300, "Help:\nWASD - camera position\nP - show/hide palette\nL - change draw layout\nI - insert new object\nC - manage collisions\nR - resize map\nM - manage sprites\nT - save to tmx file\n\n21.01.2021 :)");
      Redraw();
      while (true)
      {
        // T saves. The key stays set while held, so the 300 ms pause spaces out repeated saves.
        if (keys1[84])
        {
          save_to_file1("map.tmx");
          popup_text1 = "Map Saved";
          popup_visib1 = 1;
          need_redraw1 = true;
          PABCSystem.PABCSystem.Sleep(300);
        }
        
        // M opens the sprite manager: pages of 40 previews, in 8 columns of 110 px cells. The loop
        // runs until an empty line is entered.
        if (keys1[77])
        {
          SetGraphABCIO();
          int page=0;
          Point cell=new Point(100, 100);
          while (true)
          {
            gen_sky1(WindowWidth(), WindowHeight(), RGB(0, 40, 0), RGB(0, 100, 40)).Draw(0, 0);
            int first=page * 40;
            int col=0;
            int row=0;
            string[] names=sprites1.Keys.ToArray();
            SetFontColor(System.Drawing.Color.Lime);
            // The last page shows only the remaining sprites, up to Count - 1.
            for(int j=first; j<=PABCSystem.PABCSystem.Min(first + 39, sprites1.Count - 1); j++)
            {
              int k=10 + col * 110;
              int l=10 + row * 110;
              Picture m=sprites1[names[j]];
              Point n=propresize1(cell, new Point(m.Width, m.Height));
              m = setsize1(m, n.X, n.Y);
              m.Draw(k + (cell.X / 2 - n.X / 2), l + (cell.Y / 2 - n.Y / 2));
              Rectangle(k, l, k + cell.X, l + cell.Y);
              textout1(k + cell.X / 2, l + cell.Y / 2, 45, names[j]);
              col++;
              if (col == 8)
              {
                col = 0;
                row++;
              }
              
            }              

            TextOut(10, 553, "Page: " + PABCSystem.PABCSystem.Concat(page + "/", sprites1.Count / 40) + " Enter page or: \"remove [name]\" to delete picture, \"insert [name] [x1] [y1] [x2] [y2]\" to insert frame, \"find [name]\"");
            Redraw();
            string[] cmd=PABCSystem.PABCSystem.ReadString().Split(' ');
            if (isnumber1(cmd[0]))
            {
              page = StrToInt(cmd[0]);
            }
            else
            {
              if (cmd[0] == "") break;
              if (cmd[0] == "find")
              {
                // Without a match, find moves past the last page, which shows no previews.
                page = sprites1.Count / 40 + 1;
                for(int k=0; k<names.Length; k++)
                if (names[k].IndexOf(cmd[1]) > -1)
                {
                  // The page is that of the first name containing the search text, in dictionary
                  // key order.
                  page = k / 40;
                  break;
                }

              }
              else
              if (cmd[0] == "remove")
              {
                remove_sprite1(cmd[1]);
                // After every file edit the frames are reloaded from both files.
                reload_sprites1(new Picture("menuTexture.png"), PABCSystem.PABCSystem.ReadAllText("menuTexture.plist"));
              }
              else
              if (cmd[0] == "insert")
              {
                insert_sprite1(cmd[1], StrToInt(cmd[2]), StrToInt(cmd[3]), StrToInt(cmd[4]), StrToInt(cmd[5]));
                reload_sprites1(new Picture("menuTexture.png"), PABCSystem.PABCSystem.ReadAllText("menuTexture.plist"));
              }
              
            }
            
          }

          SetConsoleIO();
          need_redraw1 = true;
          // The key is cleared so the manager does not open again on the next pass.
          keys1[77] = false;
        }
        
        // Runs the object editor for the object down1 selected. Each command is read as a line of
        // space-separated words, and the editor stays open until exit, an empty line or a command
        // that removes the object.
        if (inspector_id1 > -1)
        {
          SetGraphABCIO();
          SetBrushColor(System.Drawing.Color.Transparent);
          while (true)
          {
            gen_sky1(WindowWidth(), WindowHeight(), RGB(0, 0, 30), RGB(0, 0, 70)).Draw(0, 0);
            string props="\n";
            for(int i=0; i<gobjs1[inspector_id1].props1.Count; i++)
            props += gobjs1[inspector_id1].props1[i].Key + " = " + gobjs1[inspector_id1].props1[i].Value + "\n";

            TextOut(10, 10, PABCSystem.PABCSystem.Concat(PABCSystem.PABCSystem.Concat("Object Editor\n\nName: " + gobjs1[inspector_id1].name1 + "\nX pos: ", gobjs1[inspector_id1].x1) + "\nY pos: ", gobjs1[inspector_id1].y1) + "\nProps: " + props + "\nCommand list:\n   name [newname]  -  rename object\n   addprop [name] [value]  -  add new property\n   setprop [name] [value]  -  set property value\n   delprop [index]  -  delete property by index\n   delete  -  delete current object          totop  -  make it first in draw order\n   exit  -  close object editor        light  -  change lighting (day/night)\nGeneral commands:\n   delete_all_collisions\n   delete_all_objects\n   clear_background\n   clear_foreground\n\nObjects:\n   spritefg - sprite on foreground (image name from \"sprite\" property)\n   spritebg - sprite on background (image name from \"sprite\" property)\n   wp_p_00 - weapon spawner (weapon list in \"weapon\" property, for example \"machete,ak47\")\n   sp_p_00 - player spawner (no properties)      ctf_sp_1 - ctf spawner (no properties)\n   fp_b_1 - flag stations (in \"sprite\" property must be \"flagStationOrange\" or \"flagStationBlue\")     fp_1  -  flag spawner\n\nFull weapon list: m93ba, flame, m14, ak47, tavor, xm8, minigun, gasnade, fragnade, empnade, machete, riot, smaw, rg6,\nphasr, shotgun, m16, sawgun, tec9, mp5, uzi, proxynade, emp, healthpack, boosttank");
            Redraw();
            string[] cmd=PABCSystem.PABCSystem.ReadString().Split(' ');
            if (cmd[0] == "exit" | cmd[0] == "")
            {
              inspector_id1 = -1;
              break;
            }
            
            // xpos and ypos set the position directly in world pixels.
            if (cmd[0] == "xpos") gobjs1[inspector_id1].x1 = StrToFloat(cmd[1]); else
            if (cmd[0] == "ypos") gobjs1[inspector_id1].y1 = StrToFloat(cmd[1]); else
            if (cmd[0] == "addprop") gobjs1[inspector_id1].props1.Add(new KeyValuePair<string, string>(cmd[1], cmd[2])); else
            if (cmd[0] == "setprop") gobjs1[inspector_id1].props1[pairinlist1(gobjs1[inspector_id1].props1, cmd[1])] = new KeyValuePair<string, string>(cmd[1], cmd[2]); else
            if (cmd[0] == "delprop") gobjs1[inspector_id1].props1.RemoveAt(StrToInt(cmd[1])); else
            {
              if (cmd[0] == "delete")
              {
                // After delete the index is gone, so inspector_id1 is reset and the editor closes.
                gobjs1.RemoveAt(inspector_id1);
                inspector_id1 = -1;
                break;
              }
              
              // The general commands act on the whole map, whichever object is open.
              if (cmd[0] == "name") gobjs1[inspector_id1].name1 = cmd[1]; else
              if (cmd[0] == "delete_all_collisions") clsn1.Clear(); else
              {
                if (cmd[0] == "delete_all_objects")
                {
                  gobjs1.Clear();
                  inspector_id1 = -1;
                  break;
                }
                
                if (cmd[0] == "clear_background")
                {
                  for(int f=0; f<map_height1; f++)
                  {
                    for(int g=0; g<map_width1; g++)
                    lay_bg1[f,g] = 0;
                  }                    

                }
                else
                if (cmd[0] == "clear_foreground")
                {
                  for(int f=0; f<map_height1; f++)
                  {
                    for(int g=0; g<map_width1; g++)
                    lay_fg1[f,g] = 0;
                  }                    

                }
                else
                if (cmd[0] == "light")
                {
                  // The light command regenerates back1 with the window size, as a day or a night
                  // gradient.
                  backday1 = !backday1;
                  if (backday1) back1 = gen_sky1(WindowWidth(), WindowHeight(), RGB(0, 162, 232), RGB(153, 217, 234)); else back1 = gen_sky1(WindowWidth(), WindowHeight(), RGB(0, 0, 0), RGB(0, 0, 40));
                }
                else
                if (cmd[0] == "totop")
                {
                  // totop swaps the object with the first one in the list, so it is drawn and
                  // saved first. The former first object takes the old index.
                  gobj1 f=gobjs1[0];
                  gobjs1[0] = gobjs1[inspector_id1];
                  gobjs1[inspector_id1] = f;
                  inspector_id1 = 0;
                }
                
              }
            }
          }

          SetConsoleIO();
        }
        
        // R asks for width, height and alignment mode, then resizes both layers. resize_matrix1
        // also moves colliders and objects.
        if (keys1[82])
        {
          SetGraphABCIO();
          SetBrushColor(ARGB(200, 0, 0, 0));
          Rectangle(0, 0, 900, 600);
          SetBrushColor(System.Drawing.Color.Black);
          // Any read error drops the rest of the resize. The map size is only set once both layers
          // are resized, so a dropped resize leaves it as it was.
          try
          {
            TextOut(10, 10, "Enter new map WIDTH: (now is " + map_width1 + ")          ");
            Redraw();
            int width=PABCSystem.PABCSystem.ReadInteger();
            TextOut(10, 10, "Enter new map HEIGHT: (now is " + map_height1 + ")          ");
            Redraw();
            int height=PABCSystem.PABCSystem.ReadInteger();
            TextOut(10, 10, "Enter resize mode:                    \nThere is 3 align modes (1 - start, 2 - center, 3 - end)\nfirst enter alignment on X and then on Y\nfor example, to align X and Y to the center, enter 22");
            Redraw();
            int mode=PABCSystem.PABCSystem.ReadInteger();
            SetConsoleIO();
            lay_bg1 = resize_matrix1(lay_bg1, width, height, mode);
            lay_fg1 = resize_matrix1(lay_fg1, width, height, mode);
            // These are set only after both layers are resized, so size and layers stay in step.
            map_width1 = width;
            map_height1 = height;
          }
          catch(Exception)
          {}
          // Cleared whatever the outcome, so one key press starts one resize.
          keys1[82] = false;
          need_redraw1 = true;
          PABCSystem.PABCSystem.Sleep(200);
        }
        
        // Each pass moves the camera 15 px. With frames paced to 20 ms, that is at most about 750
        // px per second.
        if (keys1[87])
        {
          off_y1 = off_y1 - 15;
          need_redraw1 = true;
        }
        
        if (keys1[83])
        {
          off_y1 = off_y1 + 15;
          need_redraw1 = true;
        }
        
        if (keys1[65])
        {
          off_x1 = off_x1 - 15;
          need_redraw1 = true;
        }
        
        if (keys1[68])
        {
          off_x1 = off_x1 + 15;
          need_redraw1 = true;
        }
        
        if (keys1[69])
        {
          zoom1 += 0.01;
          need_redraw1 = true;
        }
        
        if (keys1[81])
        {
          zoom1 -= 0.01;
          need_redraw1 = true;
        }
        
        // Idle passes sleep 25 ms and skip drawing.
        if (!need_redraw1 & !(popup_visib1 > 0))
        {
          PABCSystem.PABCSystem.Sleep(25);
          continue;
        }
        
        // Layers are drawn back to front: sky, background tiles, foreground tiles, colliders,
        // grid, objects, then the overlays and the map border.
        need_redraw1 = false;
        int start=PABCSystem.PABCSystem.Milliseconds();
        back1.Draw(0, 0);
        draw_layout1(lay_bg1);
        draw_layout1(lay_fg1);
        draw_colls1();
        draw_grid1(tile_size1);
        draw_objs1();
        if (showpalette1)
        {
          palette1.Draw(0, 0);
          SetBrushColor(ARGB(200, 0, 0, 0));
          TextOut(533, 33, "Draw on " + (!draw_in_bg1 ? "foreground" : "background") + "\n\n" + "X offset: " + off_x1 + "\n" + "Y offset: " + off_y1 + "\n" + "X size: " + (map_width1 * tile_size1) + "\n" + "Y size: " + (map_height1 * tile_size1) + "\n" + "tile size: " + tile_size1 + "\n" + "colliders: " + clsn1.Count + "\n" + "objects: " + gobjs1.Count);
          // The reverse of the palette pick in down1. draw_idx1 = 18 gives column 2, row 1.
          int e=(draw_idx1 - 1) % 15;
          int f=(draw_idx1 - 1) / 15;
          DrawRectangle(e * 33, f * 33, e * 33 + 33, f * 33 + 33);
        }
        
        if (collision_mode1) TextOut(10, 10, "Collision Editor\nLeft click on empty space to add point to last collider\nLeft click on point to exclude it from collider\nRight click on point to delete whole collider\nRight click on empty space to create new collider\nYou need to draw collider clockwise\nPoint radius: 10px");
        if (inspector_mode1) TextOut(10, 10, "Object Editor\nLeft click on object to edit it\nLeft click on empty space to create new object\nShift + mouse moving to move object on screen");
        SetPenColor(System.Drawing.Color.Red);
        // The red frame shows the map's edges. World (0, 0) is at window (450 - off_x1, 300 -
        // off_y1).
        DrawRectangle(450 - off_x1, 300 - off_y1, 450 - off_x1 + map_width1 * tile_size1, 300 - off_y1 + map_height1 * tile_size1);
        if (popup_visib1 > 0)
        {
          int e=FontSize();
          SetFontSize(128);
          SetFontColor(ARGB((byte)PABCSystem.PABCSystem.Trunc(PABCSystem.PABCSystem.Min(1.0, popup_visib1) * 255), 255, 0, 0));
          DrawTextCentered(450, 300, popup_text1);
          SetFontSize(e);
          // Each drawn frame lowers the popup, and the loop keeps redrawing until it reaches 0.
          popup_visib1 -= 0.02;
        }
        
        Redraw();
        // Waits out what is left of 20 ms after the frame, or nothing if drawing took longer.
        PABCSystem.PABCSystem.Sleep(PABCSystem.PABCSystem.Max(0, 20 - (PABCSystem.PABCSystem.Milliseconds() - start)));
      }  
    }
    
    /// <summary>
    /// The flag makes repeated calls do nothing. Locale settings are added before the runtime
    /// modules start, and the system module starts before the graphics modules.
    /// </summary>
    public static void __InitModule__()
    {
      if (!module_inited1)
      {
        module_inited1 = true;
        PABCSystem.PABCSystem.IsConsoleApplication = false;
        PABCSystem.PABCSystem.__CONFIG__.Add("locale", "ru");
        PABCSystem.PABCSystem.__CONFIG__.Add("full_locale", "ru-RU");
        PABCSystem_implementation______.PABCSystem_implementation______.__InitModule__();
        GraphABCHelper_implementation______.GraphABCHelper_implementation______.__InitModule__();
        GraphABC_implementation______.GraphABC_implementation______.__InitModule__();
      }
      
    }
    
    public static bool module_inited1;
    /// <summary>
    /// Sets every shared field to its start value. Offsets of 450 and 300 put world (0, 0) at the
    /// window's top-left, inspector_id1 = -1 means no editor is open, and draw_idx1 = 1 selects the
    /// first tile.
    /// </summary>
    public static void init_globals1()
    {
      keys1 = new bool[256];
      need_redraw1 = false;
      clsn1 = new List<Point[]>();
      gobjs1 = new List<gobj1>();
      map1 = "";
      tiles1 = new Picture(1, 1);
      map_width1 = 0;
      map_height1 = 0;
      tile_size1 = 0;
      sprites1 = new Dictionary<string, Picture>();
      backday1 = true;
      off_x1 = 450;
      off_y1 = 300;
      zoom1 = 0;
      showpalette1 = false;
      draw_idx1 = 1;
      draw_in_bg1 = false;
      collision_mode1 = false;
      inspector_mode1 = false;
      inspector_id1 = -1;
      popup_text1 = "";
      popup_visib1 = 0;
    }
  }
  
  /// <summary>
  /// A map object: a name, a world position in pixels and properties kept in order. Duplicate
  /// property names are allowed, and pairinlist1 finds the first one.
  /// </summary>
  public class gobj1
  {
    
    public string name1;
    
    public double x1;
    
    public double y1;
    
    public List<KeyValuePair<string, string>> props1;
    
    /// <summary>
    /// Properties start empty. read_objects1 and the object editor add them.
    /// </summary>
    public gobj1(string name, double x, double y)
    {
      this.name1 = name;
      this.x1 = x;
      this.y1 = y;
      this.props1 = new List<KeyValuePair<string, string>>();
    }
    
    /// <summary>
    /// TMX object text with the given id and rounded coordinates. The properties block is written
    /// only when there are properties. read_objects1 parses this form back.
    /// </summary>
    public string tostring1(int id)
    {
      // Coordinates are rounded here, so fractional positions lose their fraction when saved.
      string result="<object id=\"" + id + "\" name=\"" + this.name1 + "\" x=\"" + PABCSystem.PABCSystem.Round(this.x1);
      result = result + "\" y=\"" + PABCSystem.PABCSystem.Round(this.y1) + "\">\n";
      if (this.props1.Count > 0)
      {
        result = result + "<properties>\n";
        for(int i=0; i<this.props1.Count; i++)
        {
          result += "   <property name=\"" + this.props1[i].Key + "\" value=\"" + this.props1[i].Value + "\"/>\n";
        }          

        result += "</properties>\n";
      }
      
      result += "</object>";
      return result;
    }
    
  }
}
