using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using System.Drawing;
using System.Reflection;

namespace Program1
{
  public class Form3 : System.Windows.Forms.Form
  {
    /// <summary>
    /// Folder holding lepage.inp and lepage.lis. It is the startup folder if that folder can be
    /// written to, otherwise a folder under the common application data path.
    /// </summary>
    private string      allUsersAppData;
    /// <summary>
    /// Index 0 steps back to a lower matrix number and index 1 steps forward.
    /// </summary>
    private System.Windows.Forms.Button[]
                        butNrOfTrs = new Button[2];
    /// <summary>
    /// Zero-based line index in fileLines where each matrix block starts. Entry k belongs to matrix
    /// number k+1.
    /// </summary>
    private int[]       LinesOfTransformations = new int[128];
    private string[]    fileLines;
    private int         NumberOfTransformations;

    private System.Windows.Forms.TextBox textBoxO3;
    private System.Windows.Forms.TextBox txtBoxNrOfTrs;
    private System.Windows.Forms.TrackBar trackBar1;
    private System.Windows.Forms.TrackBar trackBar2;
    private System.Windows.Forms.TextBox textBox1;
    private System.Windows.Forms.TextBox textBox2;
    private System.Windows.Forms.Button button1;
    private System.Windows.Forms.Label Crit;
    private System.Windows.Forms.Label Metr;
    private System.Windows.Forms.Button butClose;
    private System.Windows.Forms.Button butDefault;
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    public Form3()
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
    }

    private void Form3_Load(object sender, System.EventArgs e)
    {
      //Check if directory has writing authorization
      //Very useful under the Vista or Server 2008.  
      try
      {
        // Writing a one-space probe file is the write test. Any exception falls through to the
        // shared data folder.
        System.IO.File.WriteAllText(Application.StartupPath + "\\Write.idx", " ");
        allUsersAppData = Application.StartupPath;
      }
      catch
      {
          allUsersAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\Ind_X";
          System.IO.Directory.CreateDirectory(allUsersAppData);
      }

      // LostFocus is wired here, not in the designer code, so leaving a box validates it just as
      // Enter does.
      textBox1.LostFocus +=new EventHandler(textBox1_LostFocus);
      textBox2.LostFocus +=new EventHandler(textBox2_LostFocus);
      
      //Create transformation steering buttons
      for(int i=0;i<2;i++)
      {
        butNrOfTrs[i] = new Button();
      }

      //Define up-arrow transformations button
      butNrOfTrs[0].Location = new Point(txtBoxNrOfTrs.Location.X + 2, txtBoxNrOfTrs.Location.Y - 21);
      butNrOfTrs[0].Size     = new Size(20, 20);
      butNrOfTrs[0].Click +=new EventHandler(resultsnrbut_Click);
      // The handler is attached before Enabled is set to false, so the change already swaps in the
      // gray image.
      butNrOfTrs[0].EnabledChanged+=new EventHandler(butNrOfTrs_EnabledChanged);
      butNrOfTrs[0].Enabled=false;
      // The shared handlers check this tag string, not the button reference, to tell the arrows
      // apart.
      butNrOfTrs[0].AccessibleDescription = "0";
      butNrOfTrs[0].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow1_Gray.png");
      // Rescaling into a new 20x20 bitmap makes the image fit the button exactly.
      Bitmap temp = new Bitmap(butNrOfTrs[0].BackgroundImage, new Size(20,20));
      butNrOfTrs[0].BackgroundImage = temp;
      this.Controls.Add(butNrOfTrs[0]);

      //Define down-arrow transformations button
      butNrOfTrs[1].Location = new Point(txtBoxNrOfTrs.Location.X + 2, txtBoxNrOfTrs.Location.Y + 21);
      butNrOfTrs[1].Size     = new Size(20, 20);
      butNrOfTrs[1].Click +=new EventHandler(resultsnrbut_Click);
      butNrOfTrs[1].EnabledChanged+=new EventHandler(butNrOfTrs_EnabledChanged);
      butNrOfTrs[1].Enabled=false;
      butNrOfTrs[1].AccessibleDescription = "1";
      butNrOfTrs[1].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow2_Gray.png");
      temp = new Bitmap(butNrOfTrs[1].BackgroundImage, new Size(20,20));
      butNrOfTrs[1].BackgroundImage = temp;
      this.Controls.Add(butNrOfTrs[1]);

      //Prepare and launch the program
      String uri = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase);
      // "file:\C:\dir" on Windows, "file:/dir" on Mono: the path starts after "file:\" or "file:".
      uri = uri.Substring(uri.StartsWith("file:\\") ? 6 : 5);
      Process proc = new Process();
      proc.StartInfo.FileName = Application.StartupPath + @"\lepage.exe";
      // A bare "lepage.inp" argument resolves against this working directory, which is the
      // assembly folder.
      proc.StartInfo.WorkingDirectory = uri;
      // When the data lives in the shared folder, the input needs a full path, because the working
      // directory does not hold it.
      if(allUsersAppData == Application.StartupPath) 
        proc.StartInfo.Arguments = "lepage.inp";
      else
        proc.StartInfo.Arguments = allUsersAppData + "\\lepage.inp";
      proc.StartInfo.UseShellExecute = false;
      proc.StartInfo.CreateNoWindow = true; 
      proc.Start();
      // The wait is needed because lepage.lis is read right after. Without it the old or partly
      // written file could be read.
      proc.WaitForExit();
      proc.Dispose();

      String input = allUsersAppData + @"\lepage.lis";
      fileLines    = File.ReadAllLines(input);

      Readfile();
    }

    /// <summary>
    /// Rebuilds the index of matrix blocks from fileLines, resets the counter to 1 and shows matrix
    /// 1. It sets only the forward arrow, so callers must disable the back arrow themselves.
    /// </summary>
    private void Readfile()
    {
      string[]    linesToDisplay;        
      int         startLineNumber;
      int         i;

      // Resetting the count means a rerun replaces the old index rather than appending to it.
      NumberOfTransformations = 0;

      //To end of the file
      for (int j=0; j < fileLines.Length; j++)
      {
        if(fileLines[j].Trim()=="=== TRANSFORMATION MATRIX: INPUT (A,B,C) TO CONVENTIONAL CELL(A', B', C') ===")
        {
          NumberOfTransformations += 1;
          LinesOfTransformations[NumberOfTransformations - 1] = j + 6;
        }
      }
      
      if (NumberOfTransformations==0)
      {
        txtBoxNrOfTrs.Text="";
        butNrOfTrs[1].Enabled=false;
        // The leading line breaks push the message down into the middle of the multiline box.
        textBoxO3.Text = "\r\n\r\n              No Solutions!!!" ;
      }
      else
      {
        // Setting Enabled to true raises EnabledChanged, which loads the normal arrow image.
        butNrOfTrs[1].Enabled=true;
        startLineNumber=LinesOfTransformations[0];
        txtBoxNrOfTrs.Text = "1";

        //Display results for the lowest cell volume
        i=startLineNumber;

        //Create displayed matrices
        linesToDisplay = new string[7];
        while(i<startLineNumber+7)
        {
          linesToDisplay[i-startLineNumber]=fileLines[i];
          i+=1;
        }
        
        textBoxO3.Lines = linesToDisplay;
        
        // With a single matrix there is nowhere to step, so the forward arrow is shown gray and
        // disabled.
        if (NumberOfTransformations==1)
        {
          butNrOfTrs[1].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow2_Gray.png");
          Bitmap temp2 = new Bitmap(butNrOfTrs[1].BackgroundImage, new Size(20,20));
          butNrOfTrs[1].BackgroundImage = temp2;
          butNrOfTrs[1].Enabled=false;
        }
        if (NumberOfTransformations>1)
        {
          butNrOfTrs[1].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow2.png");
          Bitmap temp2 = new Bitmap(butNrOfTrs[1].BackgroundImage, new Size(20,20));
          butNrOfTrs[1].BackgroundImage = temp2;
        }
      }
    }
    private void resultsnrbut_Click(object sender, System.EventArgs e)
    {
      // Both arrows share this handler, and the tag set in Form3_Load decides the direction.
      Button sndr = sender as Button;

      int     i;
      int     startLineNumber;
      string[]    linesToDisplay;
      int     Nr;

      // The counter box holds the current 1-based matrix number. It is re-parsed on every click,
      // so editing it by hand moves the starting point. Text that is no number counts as 0.
      int.TryParse(txtBoxNrOfTrs.Text, out Nr);

      // Tag "0" steps down one. With 3 in the box, Nr becomes 2 and the block at
      // LinesOfTransformations[1] is shown.
      if (sndr.AccessibleDescription=="0")
        Nr=Nr-1;

      if (sndr.AccessibleDescription=="1")
        Nr=Nr+1;

      // A number typed outside 1..NumberOfTransformations goes to the nearest matrix.
      Nr = Math.Min(Math.Max(Nr, 1), NumberOfTransformations);
      // After the clamp, Nr-1 is a valid zero-based index into the block starts found by Readfile.
      startLineNumber=LinesOfTransformations[Nr-1];
      i=startLineNumber;
      linesToDisplay = new string[7];
      while(i<startLineNumber+7)
      {
        linesToDisplay[i-startLineNumber]=fileLines[i];
        i+=1;
      }
      textBoxO3.Lines = linesToDisplay;

      // Writing the clamped number back fixes any out-of-range value the user typed.
      txtBoxNrOfTrs.Text = Nr.ToString();

      // Each arrow is disabled at its end of the range 1..NumberOfTransformations.
      if (Nr==1)
        butNrOfTrs[0].Enabled=false;
      else
        butNrOfTrs[0].Enabled=true;

      if (Nr==NumberOfTransformations)
        butNrOfTrs[1].Enabled=false;
      else
        butNrOfTrs[1].Enabled=true;
    }
    
    /// <summary>
    /// Swaps an arrow between its gray and normal image whenever its Enabled state changes, so
    /// callers only need to set Enabled.
    /// </summary>
    private void butNrOfTrs_EnabledChanged(object sender, System.EventArgs e)
    {
      Button sndr = sender as Button;

      if (sndr.AccessibleDescription=="0")
      {
        if (!sndr.Enabled)
        {
          butNrOfTrs[0].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow1_Gray.png");
          Bitmap temp2 = new Bitmap(butNrOfTrs[0].BackgroundImage, new Size(20,20));
          butNrOfTrs[0].BackgroundImage = temp2;
        }
        else
        {
          butNrOfTrs[0].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow1.png");
          Bitmap temp2 = new Bitmap(butNrOfTrs[0].BackgroundImage, new Size(20,20));
          butNrOfTrs[0].BackgroundImage = temp2;
        }
      }

      if (sndr.AccessibleDescription=="1")
      {
        if (!sndr.Enabled)
        {
          butNrOfTrs[1].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow2_Gray.png");
          Bitmap temp2 = new Bitmap(butNrOfTrs[1].BackgroundImage, new Size(20,20));
          butNrOfTrs[1].BackgroundImage = temp2;
        }
        else
        {
          butNrOfTrs[1].BackgroundImage = Image.FromFile(Application.StartupPath + "//arrow2.png");
          Bitmap temp2 = new Bitmap(butNrOfTrs[1].BackgroundImage, new Size(20,20));
          butNrOfTrs[1].BackgroundImage = temp2;
        }
      }
    }

    /// <summary>
    /// The bar runs from 1 to 500 in hundredths, so a value of 250 shows as 2.5, giving a range of
    /// 0.01 to 5.00.
    /// </summary>
    private void trackBar1_Scroll(object sender, System.EventArgs e)
    {
      float f_tmp;
      float val=35;
      val = trackBar1.Value;
      f_tmp = val/100;
      // ToString follows the current culture and may write a decimal comma. changeToFloat accepts
      // either separator.
      textBox1.Text = f_tmp.ToString();
    }
    
    /// <summary>
    /// The bar runs from 1 to 100, so the text ranges from 0.01 to 1.00. A value of 10 shows as
    /// 0.1.
    /// </summary>
    private void trackBar2_Scroll(object sender, System.EventArgs e)
    {
      float f_tmp;
      float val = trackBar2.Value;
      f_tmp = val/100;
      textBox2.Text = f_tmp.ToString();
    }

    /// <summary>
    /// Writes the CRIT and METR text into lepage.inp, runs lepage.exe again and reloads its
    /// results.
    /// </summary>
    private void button1_Click(object sender, System.EventArgs e)
    {
      String      uri              = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase);
      uri                          = uri.Substring(uri.StartsWith("file:\\") ? 6 : 5);
      String      input            = "";
      String[]    fileLinesToInput = new string[6];
      // This local shadows the fileLines field. The results are stored through this.fileLines
      // further down.
      String[]    fileLines        = new string[6];

      // The input file must have at least six lines, and only the first six are written back.
      fileLinesToInput = File.ReadAllLines(allUsersAppData+ "\\lepage.inp");
      
      for(int i=0;i<6;i++)
      {
        fileLines[i] = fileLinesToInput[i];
      }
      
      fileLines[1] = "";
      fileLines[2] = "";
      // The values are built from the text boxes as they stand, so edits not yet validated by
      // Enter or LostFocus still go in.
      fileLinesToInput[1] = "CRIT    " + textBox1.Text;
      fileLinesToInput[2] = "METR    " + textBox2.Text;
      for(int i=0;i<fileLinesToInput[1].Length;i++)
      {
        // Commas become dots so the input file always uses a dot decimal whatever the culture.
        // "0,1" gives "METR    0.1".
        if (fileLinesToInput[1][i]==',') fileLines[1] = fileLines[1] + "."; 
        else fileLines[1]=fileLines[1] + fileLinesToInput[1][i]; 
      }
      for(int i=0;i<fileLinesToInput[2].Length;i++)
      {
        if (fileLinesToInput[2][i]==',') fileLines[2]=fileLines[2] + "."; 
        else fileLines[2]=fileLines[2] + fileLinesToInput[2][i];
      }
      File.WriteAllLines(allUsersAppData+ @"//lepage.inp", fileLines);

      Process proc = new Process();
      proc.StartInfo.FileName = Application.StartupPath + @"//lepage.exe";
      proc.StartInfo.WorkingDirectory = uri;
      if(allUsersAppData == Application.StartupPath) 
        proc.StartInfo.Arguments = "lepage.inp";
      else
        proc.StartInfo.Arguments = allUsersAppData+ "\\lepage.inp";
      proc.StartInfo.UseShellExecute = false;
      proc.StartInfo.CreateNoWindow = true; 
      proc.Start();
      proc.WaitForExit();
      proc.Dispose();

      input = allUsersAppData + @"\lepage.lis";
      // The this qualifier is needed to reach the field that Readfile reads, past the local of the
      // same name.
      this.fileLines = File.ReadAllLines(input);
      // Readfile always shows matrix 1, so the back arrow is disabled here.
      butNrOfTrs[0].Enabled=false;
      Readfile();
    }

    /// <summary>
    /// Enter validates the CRIT text. A value outside 0.0001 to 5, or one that cannot be parsed,
    /// restores the text from the bar.
    /// </summary>
    private void textBox1_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Return)
      {
        try
        {
          float f = changeToFloat(textBox1.Text);
          if ((f > 5) || (f < 0.0001))
          {
            textBox1.Text = (trackBar1.Value/100f).ToString();
            return;
          }
          // 2.504 rounds to 250. A value of 0.004 passes the bound but rounds to 0, which is below
          // the bar's minimum of 1, so the setter throws and the catch restores the text.
          int i = (int)(Math.Round(f*100));
          trackBar1.Value = i;
        }
        catch
        {
          textBox1.Text = (trackBar1.Value/100f).ToString();
          return;
        }
        // This is reached only on success, and it keeps Enter from going on to the text box.
        e.Handled = e.SuppressKeyPress = true;
      }      
    }
        
    /// <summary>
    /// Applies the same checks as the Enter handler when the box loses focus, with no key to
    /// suppress.
    /// </summary>
    private void textBox1_LostFocus(object sender, System.EventArgs e)
    {
      try
      {
        float f = changeToFloat(textBox1.Text);
        if ((f > 5) || (f < 0.0001))
        {
          textBox1.Text = (trackBar1.Value/100f).ToString();
          return;
        }
        int i = (int)(Math.Round(f*100));
        trackBar1.Value = i;
      }
      catch
      {
        textBox1.Text = (trackBar1.Value/100f).ToString();
      }      
    }

    /// <summary>
    /// This does the same as the CRIT handler, but the upper bound is 1 to match the bar's maximum
    /// of 100.
    /// </summary>
    private void textBox2_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Return)
      {
        try
        {
          float f = changeToFloat(textBox2.Text);
          if ((f > 1) || (f < 0.0001))
          {
            textBox2.Text = (trackBar2.Value/100f).ToString();
            return;
          }
          int i = (int)(Math.Round(f*100));
          trackBar2.Value = i;
        }
        catch
        {
          textBox2.Text = (trackBar2.Value/100f).ToString();
          return;
        }
        e.Handled = e.SuppressKeyPress = true;
      }      
    }
        
    private void textBox2_LostFocus(object sender, System.EventArgs e)
    {
      try
      {
        float f = changeToFloat(textBox2.Text);
        if ((f > 1) || (f < 0.0001))
        {
          textBox2.Text = (trackBar2.Value/100f).ToString();
          return;
        }
        int i = (int)(Math.Round(f*100));
        trackBar2.Value = i;
      }
      catch
      {
        textBox2.Text = (trackBar2.Value/100f).ToString();
      }      
    }
    
    /// <summary>
    /// Tries the current culture first, with no group separators (so "0,5" is never read as 5),
    /// then retries with dots and commas swapped. Returns 0 if
    /// both fail, which callers reject through their 0.0001 lower bound.
    /// </summary>
    public float changeToFloat(string s)
    {
      float  f = 0;
      String l = "";
      s = s.Trim();
      try
      {
        // NumberStyles.Float leaves out thousands separators, so under a dot culture "0,5" fails
        // here instead of parsing as 5.
        f = float.Parse(s, System.Globalization.NumberStyles.Float);
        return(f);
      }
      catch
      {
        try
        {//Change dots to commas
          for (int i=0; i<s.Length; i++)
          {
            if (s[i]==',') l += "."; 
            else if (s[i]=='.') l += ",";
            else l+=s[i];
          }
          // This uses the default style for the current culture. "0.5" under a comma culture is
          // retried as "0,5".
          f = float.Parse(l);
          return(f);
        }
        catch
        {
          return(0);
        }
      }
    }

    private void butClose_Click(object sender, System.EventArgs e)
    {
      Close();
    }

    private void butDefault_Click(object sender, System.EventArgs e)
    {
      trackBar1.Value = 250;
      trackBar2.Value = 10;
      textBox1.Text = "2.5";
      // The comma form is accepted, because button1_Click changes commas to dots before writing.
      textBox2.Text = "0,1";
    }

    /// <summary>
    /// Clicking the bare form moves focus to the run button, so a text box being edited loses focus
    /// and its value is validated.
    /// </summary>
    private void Form3_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e){button1.Focus();}
    
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.textBoxO3 = new System.Windows.Forms.TextBox();
      this.txtBoxNrOfTrs = new System.Windows.Forms.TextBox();
      this.trackBar1 = new System.Windows.Forms.TrackBar();
      this.trackBar2 = new System.Windows.Forms.TrackBar();
      this.textBox1 = new System.Windows.Forms.TextBox();
      this.textBox2 = new System.Windows.Forms.TextBox();
      this.button1 = new System.Windows.Forms.Button();
      this.Crit = new System.Windows.Forms.Label();
      this.Metr = new System.Windows.Forms.Label();
      this.butClose = new System.Windows.Forms.Button();
      this.butDefault = new System.Windows.Forms.Button();
      ((System.ComponentModel.ISupportInitialize)(this.trackBar1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.trackBar2)).BeginInit();
      this.SuspendLayout();
      // 
      // textBoxO3
      // 
      this.textBoxO3.Font = new System.Drawing.Font("Lucida Console", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
      this.textBoxO3.Location = new System.Drawing.Point(12, 35);
      this.textBoxO3.Multiline = true;
      this.textBoxO3.Name = "textBoxO3";
      this.textBoxO3.Size = new System.Drawing.Size(581, 105);
      this.textBoxO3.TabIndex = 0;
      this.textBoxO3.TabStop = false;
      // 
      // txtBoxNrOfTrs
      // 
      this.txtBoxNrOfTrs.Location = new System.Drawing.Point(599, 64);
      this.txtBoxNrOfTrs.Name = "txtBoxNrOfTrs";
      this.txtBoxNrOfTrs.Size = new System.Drawing.Size(25, 20);
      this.txtBoxNrOfTrs.TabIndex = 1;
      // 
      // trackBar1
      // 
      this.trackBar1.LargeChange = 1;
      this.trackBar1.Location = new System.Drawing.Point(66, 157);
      this.trackBar1.Maximum = 500;
      this.trackBar1.Minimum = 1;
      this.trackBar1.Name = "trackBar1";
      this.trackBar1.Size = new System.Drawing.Size(170, 45);
      this.trackBar1.TabIndex = 2;
      this.trackBar1.TickFrequency = 10;
      this.trackBar1.TickStyle = System.Windows.Forms.TickStyle.None;
      this.trackBar1.Value = 250;
      this.trackBar1.Scroll += new System.EventHandler(this.trackBar1_Scroll);
      // 
      // trackBar2
      // 
      this.trackBar2.LargeChange = 1;
      this.trackBar2.Location = new System.Drawing.Point(66, 194);
      this.trackBar2.Maximum = 100;
      this.trackBar2.Minimum = 1;
      this.trackBar2.Name = "trackBar2";
      this.trackBar2.Size = new System.Drawing.Size(170, 45);
      this.trackBar2.TabIndex = 3;
      this.trackBar2.TickFrequency = 10;
      this.trackBar2.TickStyle = System.Windows.Forms.TickStyle.None;
      this.trackBar2.Value = 10;
      this.trackBar2.Scroll += new System.EventHandler(this.trackBar2_Scroll);
      // 
      // textBox1
      // 
      this.textBox1.Location = new System.Drawing.Point(242, 157);
      this.textBox1.Name = "textBox1";
      this.textBox1.Size = new System.Drawing.Size(28, 20);
      this.textBox1.TabIndex = 4;
      this.textBox1.Text = "2.5";
      this.textBox1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBox1_KeyDown);
      // 
      // textBox2
      // 
      this.textBox2.Location = new System.Drawing.Point(242, 197);
      this.textBox2.Name = "textBox2";
      this.textBox2.Size = new System.Drawing.Size(28, 20);
      this.textBox2.TabIndex = 5;
      this.textBox2.Text = "0.1";
      this.textBox2.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBox2_KeyDown);
      // 
      // button1
      // 
      this.button1.Location = new System.Drawing.Point(341, 175);
      this.button1.Name = "button1";
      this.button1.Size = new System.Drawing.Size(143, 42);
      this.button1.TabIndex = 6;
      this.button1.Text = "LePage";
      this.button1.UseVisualStyleBackColor = true;
      this.button1.Click += new System.EventHandler(this.button1_Click);
      // 
      // Crit
      // 
      this.Crit.AutoSize = true;
      this.Crit.Location = new System.Drawing.Point(28, 160);
      this.Crit.Name = "Crit";
      this.Crit.Size = new System.Drawing.Size(32, 13);
      this.Crit.TabIndex = 7;
      this.Crit.Text = "CRIT";
      // 
      // Metr
      // 
      this.Metr.AutoSize = true;
      this.Metr.Location = new System.Drawing.Point(28, 197);
      this.Metr.Name = "Metr";
      this.Metr.Size = new System.Drawing.Size(38, 13);
      this.Metr.TabIndex = 8;
      this.Metr.Text = "METR";
      // 
      // butClose
      // 
      this.butClose.Location = new System.Drawing.Point(549, 223);
      this.butClose.Name = "butClose";
      this.butClose.Size = new System.Drawing.Size(75, 23);
      this.butClose.TabIndex = 9;
      this.butClose.Text = "Exit";
      this.butClose.UseVisualStyleBackColor = true;
      this.butClose.Click += new System.EventHandler(this.butClose_Click);
      // 
      // butDefault
      // 
      this.butDefault.Location = new System.Drawing.Point(82, 223);
      this.butDefault.Name = "butDefault";
      this.butDefault.Size = new System.Drawing.Size(123, 23);
      this.butDefault.TabIndex = 10;
      this.butDefault.Text = "Default parameters";
      this.butDefault.UseVisualStyleBackColor = true;
      this.butDefault.Click += new System.EventHandler(this.butDefault_Click);
      // 
      // Form3
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(636, 258);
      this.Controls.Add(this.butDefault);
      this.Controls.Add(this.butClose);
      this.Controls.Add(this.Metr);
      this.Controls.Add(this.Crit);
      this.Controls.Add(this.button1);
      this.Controls.Add(this.textBox2);
      this.Controls.Add(this.textBox1);
      this.Controls.Add(this.trackBar2);
      this.Controls.Add(this.trackBar1);
      this.Controls.Add(this.txtBoxNrOfTrs);
      this.Controls.Add(this.textBoxO3);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.Name = "Form3";
      this.ShowIcon = false;
      this.Text = "LePage";
      this.Load += new System.EventHandler(this.Form3_Load);
      this.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Form3_MouseClick);
      ((System.ComponentModel.ISupportInitialize)(this.trackBar1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.trackBar2)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion
  }
}
