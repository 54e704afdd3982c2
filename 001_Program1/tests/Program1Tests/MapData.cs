/*
 * Builds the small data that the editor tests share. This is a TMX map of 6 x 4 cells of 8 px,
 * with two layers, one collider and two objects, plus a 3 x 3 tile texture and a menu plist with
 * one frame. All of it is written into a new temporary folder. The file also turns off parallel
 * test runs in the assembly, since the tests change Program's static fields.
 */
using System;
using System.Drawing;
using System.IO;
using Program1;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>Small editor data made for the tests: 8 px tiles, a 6 x 4 map, one menu frame.</summary>
static class MapData
{
  /// <summary>
  /// The crate frame {{2,3},{6,5}} yields the 6 x 5 sprite that the session test expects.
  /// </summary>
  public const string Plist = "<plist version=\"1.0\">\n<dict>\n\t<key>frames</key>\n\t<dict>\n\t<key>crate.png</key>\n\t<dict>\n\t<key>frame</key>\n\t<string>{{2,3},{6,5}}</string>\n\t</dict>\n\t</dict>\n\t<key>metadata</key>\n\t<dict>\n\t<key>size</key>\n\t<string>{16,16}</string>\n\t</dict>\n</dict>\n</plist>\n";

  /// <summary>
  /// Each seed gives a different layer: seed 3, row 1, column 4 gives (6 + 4 + 3) mod 10 = 3.
  /// </summary>
  public static byte[,] Layer(int seed)
  {
    var m = new byte[4, 6];
    for (int r = 0; r < 4; r++)
      for (int c = 0; c < 6; c++) m[r, c] = (byte)((r * 6 + c + seed) % 10);
    return m;
  }

  /// <summary>
  /// The first layer's data has line breaks and spaces around it and the second has none, so
  /// reading is exercised both ways.
  /// </summary>
  public static string Tmx(string objectName) =>
    "<map version=\"1.0\" width=\"6\" height=\"4\" tilewidth=\"8\" tileheight=\"8\">\n" +
    " <layer name=\"tilebg\" width=\"6\" height=\"4\">\n  <data encoding=\"base64\" compression=\"gzip\">\n   " + Program.encodelayout1(Layer(0)) + "\n  </data>\n </layer>\n" +
    " <layer name=\"tile\" width=\"6\" height=\"4\">\n  <data encoding=\"base64\" compression=\"gzip\">" + Program.encodelayout1(Layer(5)) + "</data>\n </layer>\n" +
    " <objectgroup name=\"collision\">\n  <object id=\"1\" name=\"co_poly\" x=\"20\" y=\"10\">\n   <polygon points=\"-10,-5 10,-5 10,5\"/>\n  </object>\n </objectgroup>\n" +
    " <objectgroup name=\"objects\">\n  <object id=\"2\" name=\"sp_p_00\" x=\"12\" y=\"20\"/>\n" +
    "  <object id=\"3\" name=\"" + objectName + "\" x=\"100\" y=\"24\">\n   <properties>\n    <property name=\"sprite\" value=\"crate\"/>\n   </properties>\n  </object>\n </objectgroup>\n</map>\n";

  /// <summary>A texture of 3 x 3 tiles of 8 px: 1 px border, 2 px between tiles, tile i filled with grey i * 20.</summary>
  public static Bitmap Tiles()
  {
    var b = new Bitmap(30, 30);
    for (int i = 0; i < 9; i++)
      for (int y = 0; y < 8; y++)
        for (int x = 0; x < 8; x++) b.SetPixel(1 + i % 3 * 10 + x, 1 + i / 3 * 10 + y, Color.FromArgb(i * 20, i * 20, i * 20));
    return b;
  }

  /// <summary>A new folder holding map.tmx, tiles.png, menuTexture.png and menuTexture.plist.</summary>
  public static string Folder(string objectName = "Tower")
  {
    // The random name gives each call its own folder.
    string dir = Path.Combine(Path.GetTempPath(), "map-" + Path.GetRandomFileName());
    Directory.CreateDirectory(dir);
    File.WriteAllText(Path.Combine(dir, "map.tmx"), Tmx(objectName));
    using (Bitmap tiles = Tiles()) tiles.Save(Path.Combine(dir, "tiles.png"));
    using (var menu = new Bitmap(16, 16)) menu.Save(Path.Combine(dir, "menuTexture.png"));
    File.WriteAllText(Path.Combine(dir, "menuTexture.plist"), Plist);
    return dir;
  }
}
