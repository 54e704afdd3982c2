/*
 * Shows a small information window that sets a title line in a rich text box on load and starts an
 * external browser process for any link clicked in it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using Microsoft.Win32;

namespace Program1
{
  public class Form4 : System.Windows.Forms.Form
  {
    /// <summary>
    /// Holds the process for the most recently clicked link, replaced on each click.
    /// </summary>
    public Process p = new Process();
    private System.Windows.Forms.RichTextBox richTextBox1;
    private System.ComponentModel.IContainer components = null;

    public Form4()
    {
      InitializeComponent();
    }

    private void Form4_Load(object sender, System.EventArgs e)
    {
      string[] s = new string[10];
      s[3] = "Ind_X_GUI   v. 1.0";
      s[5] = "This is a user interface of Ind_X - a program for indexing ";
      s[6] = "diffraction data given in the form of reciprocal lattice nodes.";
      s[7] = "For more on Ind_X and for an explanation of particular parameters, see the file 'Ind_X.pdf' in the application directory.";
      s[8] = "The console version of Ind_X is available at: http://downloads.example/indexing/downloads.html";
      richTextBox1.SelectionFont = new Font("Microsoft Sans Serif", 10);
      richTextBox1.Text = s[3] ;
      // The handler is attached on load, so links can be opened only after the form has been
      // shown.
      richTextBox1.LinkClicked +=new LinkClickedEventHandler(textboxWinieta_LinkClicked);
    }

    //Open Firefox hyperlink
    private void textboxWinieta_LinkClicked(object sender,LinkClickedEventArgs e)
    {
      // The browser is started by executable name with the link as its argument. If that name
      // cannot be resolved, Start throws and nothing here catches it.
      p = System.Diagnostics.Process.Start("Firefox.exe", e.LinkText);
    }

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
      this.richTextBox1 = new System.Windows.Forms.RichTextBox();
      this.SuspendLayout();
      // 
      // richTextBox1
      // 
      this.richTextBox1.Location = new System.Drawing.Point(12, 12);
      this.richTextBox1.Name = "richTextBox1";
      this.richTextBox1.Size = new System.Drawing.Size(384, 226);
      this.richTextBox1.TabIndex = 0;
      this.richTextBox1.Text = "";
      // 
      // Form4
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.Color.White;
      this.ClientSize = new System.Drawing.Size(408, 250);
      this.Controls.Add(this.richTextBox1);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.Name = "Form4";
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "Form4";
      this.Load += new System.EventHandler(this.Form4_Load);
      this.ResumeLayout(false);

    }
    #endregion

  }
}
