using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Security.Cryptography;

namespace PeterO {
  /// <summary>Provides a method to securely delete a file.</summary>
  public static class Shredder {
/// <summary>
/// One pass rewrites each 4096-byte chunk three times in place before moving on: random bytes, then
/// their ones complement, then fresh random bytes. Writes never go past the current length, so the
/// file size stays the same.
/// </summary>
private static void ShreddingPass(FileStream stream,
                              RandomNumberGenerator rng){
       long len=stream.Length;
       byte[] bytes=new byte[4096];
       // Each pass starts again from the beginning, because the previous pass left the position at
       // the end.
       stream.Position=0;
       while(len>0){
         // Only the final chunk can be shorter. A 10000-byte file is handled as chunks of 4096,
         // 4096 and 1808 bytes.
         int numbytes=(int)Math.Min(4096,len);
         // Both rewrites seek back here, so all three writes cover the same bytes.
         long origStreamPos=stream.Position;
                // fill the buffer with random bytes
         rng.GetBytes(bytes);
                // write random bytes to all of the file
         stream.Write(bytes,0,numbytes);
                // complement the random bytes
         for(int i=0;i<numbytes;i++){
           bytes[i]^=0xff;
         }
                // seek back to the start of the last write
         stream.Position=origStreamPos;
                // write complemented random bytes
         stream.Write(bytes,0,numbytes);
         // This can go below zero after the last, shorter chunk, which still ends the loop.
         len-=4096;
                // fill the buffer with random bytes
         rng.GetBytes(bytes);
                // seek back to the start of the last write
         stream.Position=origStreamPos;
                // write the random bytes again
         stream.Write(bytes,0,numbytes);
       }
}

    /// <summary>Securely deletes a file.  After this method is called,
    /// the file no longer exists.
    /// <para>The file will be deleted using 5 shredding
    /// passes.  Each shredding pass replaces each byte first with a random
    /// value, then with the random value's ones complement, and then
    /// with another random value. </para>
    /// <para>
    /// This implementation uses a strong random number generator to get
    /// random bytes for shredding the file.</para></summary>
    /// <param name='filePath'>The path of the file to delete.</param>
    public static void Shred(string filePath){
      // A missing path is ignored rather than reported.
      if(!File.Exists(filePath)){ return; }
      // Clears read-only and other attributes so the file can be opened for writing.
      File.SetAttributes(filePath,FileAttributes.Normal);
      // DeleteOnClose removes the file when the stream is disposed, after the last pass.
      // FileShare.None keeps other handles out while it is overwritten, and WriteThrough sends
      // each write past the system cache.
      using(var
            stream=new FileStream(filePath,FileMode.Open,
                                 FileAccess.Write,FileShare.None,4096,
                                 FileOptions.WriteThrough|FileOptions.DeleteOnClose)){
        using(var rng=new RNGCryptoServiceProvider()){
          // Five passes of three writes each mean every byte is overwritten 15 times.
          for(int pass=0;pass<5;pass++){
            ShreddingPass(stream,rng);
          }
        }
      }
    }
  }
}

namespace FileShredder {
/// <summary>The application's main form.</summary>
public class MainForm : Form {
 /// <summary>The data dragged onto the form.</summary>
 private string[] data;

 /// <summary>The components container.</summary>
 private System.ComponentModel.IContainer components;
 /// <summary>The timer which is used to ease dragging onto the form.</summary>
 private Timer timer1;
 /// <summary>The 'drag files here' label.</summary>
 private Label label1;

 /// <summary>Initializes a new instance of <see cref='FileShredder.MainForm'/>
 /// class.</summary>
 public MainForm(){
  this.InitializeComponent();
 }

 /// <summary>Handles the drag drop event.</summary>
 /// <param name='sender'>The event sender.</param>
 /// <param name='e'>The event arguments.</param>
 private void MainFormDragDrop(object sender, DragEventArgs e)
 {
  // Only stores the dropped paths. The timer picks them up, so the drop handler returns before any
  // modal dialog is shown.
  this.data=e.Data.GetData(DataFormats.FileDrop) as string[];
 }

 /// <summary>Handles the drag enter event.</summary>
 /// <param name='sender'>The event sender.</param>
 /// <param name='e'>The event arguments.</param>
 private void MainFormDragEnter(object sender, DragEventArgs e)
 {
  string[] d=e.Data.GetData(DataFormats.FileDrop) as string[];
  if(d!=null){
   // Data that is not a file list keeps the default effect and cannot be dropped.
   e.Effect=DragDropEffects.Copy;
  }
 }

 /// <summary>Handles the tick event of the timer.</summary>
 /// <param name='sender'>The event sender.</param>
 /// <param name='e'>The event arguments.</param>
 private void Timer1Tick(object sender, EventArgs e)
 {
  if(this.data!=null){
   string[] localData=this.data;
   // Cleared before the dialogs so later ticks do not handle the same drop again.
   this.data=null;
   System.Text.StringBuilder sb=new System.Text.StringBuilder();
   int ct=0;
   // Up to nine paths are listed by name; larger drops only show how many paths were dropped.
   if(localData.Length<10){
    sb.AppendLine("Are you sure you want to delete the following?");
    sb.AppendLine("");
    foreach(var file in localData){
     if(File.Exists(file) || Directory.Exists(file)){
      sb.AppendLine(file);
      ct++;
     }
    }
  } else {
    sb.AppendFormat("Are you sure you want to delete " +
                    "these {0} files?",localData.Length);
    foreach(var file in localData){
     if(File.Exists(file) || Directory.Exists(file)){
      ct++;
     }
    }
  }
  // ct counts only paths that still exist, so nothing is asked when none do. The whole dropped
  // list is still passed on.
  if(ct>0 && DialogResult.Yes==MessageBox.Show(sb.ToString(),
                "File Shredder" ,MessageBoxButtons.YesNo)){
   ProgressForm prog=new ProgressForm(localData);
   prog.ShowDialog(this);
  }
 }
}

/// <summary>Releases the unmanaged resources used by the <see
/// cref='FileShredder.MainForm'/> and optionally releases the managed resources.
/// </summary>
/// <param name='disposing'><c>true</c> to release both managed and
/// unmanaged resources; <c>false</c> to release only unmanaged resources.
/// </param>
protected override void Dispose(bool disposing)
 {
  if (disposing && (this.components != null)) {
    this.components.Dispose();
  }
  base.Dispose(disposing);
 }

 /// <summary>
 /// Required method for Designer support - do not modify
 /// the contents of this method with the code editor.
 /// </summary>
 private void InitializeComponent()
 {
  this.components=new System.ComponentModel.Container();
  this.label1=new Label();
  this.timer1=new Timer(components);
  this.SuspendLayout();
  this.label1.Font=new Font("Microsoft Sans Serif",15.75f,
                    FontStyle.Regular,GraphicsUnit.Point,
                    ((byte)(0)));
  this.label1.Location=new Point(12,9);
  this.label1.Name="label1";
  this.label1.Size=new Size(222,89);
  this.label1.TabIndex=0;
  this.label1.Text="Drag files here to shred them.";
  this.label1.TextAlign=ContentAlignment.MiddleCenter;
  this.timer1.Enabled=true;
  this.timer1.Tick+=new EventHandler(this.Timer1Tick);
  this.AllowDrop=true;
  this.AutoScaleDimensions=new SizeF(6F,13F);
  this.AutoScaleMode=AutoScaleMode.Font;
  this.ClientSize=new Size(246,107);
  this.Controls.Add(this.label1);
  this.FormBorderStyle=FormBorderStyle.FixedSingle;
  this.MaximizeBox=false;
  this.Name="MainForm";
  this.SizeGripStyle=SizeGripStyle.Hide;
  this.Text="FileShredder";
  this.DragDrop+=new DragEventHandler(this.MainFormDragDrop);
  this.DragEnter+=new DragEventHandler(this.MainFormDragEnter);
  this.ResumeLayout(false);
 }
}
}
