using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;
using System.Security.Cryptography;
using PeterO;

namespace FileShredder {
/// <summary>A progress form that deletes files in the background while showing
/// the progress of the deletion.
/// <para><b>Deleted files can't be recovered.</b> To hide the original
/// names, the files are <i>first</i> renamed to random names.</para></summary>
public class ProgressForm : Form {
   /// <summary>Gets or sets a value indicating the file currently being
   /// deleted.</summary>
   /// <value>A value indicating the file currently being deleted.</value>
public string CurrentFile { get {
      // The worker thread sets this value and the UI timer reads it, so both sides take the lock.
      lock(this.currentFileLock){
        return this.currentFile;
      }
    }
    set {
      lock(this.currentFileLock){
       this.currentFile=value;
      }
    }
  }
 /// <summary>The current file that is being deleted.</summary>
 private string currentFile=String.Empty;

 /// <summary>The lock for currentFile.</summary>
 private object currentFileLock=new object();

 /// <summary>An object used for generating pseudorandom numbers.</summary>
 private Random random=new Random();

 /// <summary>The array of files to delete.</summary>
private string[] files;
 /// <summary>Set when the thread is done deleting files.</summary>
 private volatile bool done;
 /// <summary>Gets the fraction of files deleted so far, as a number
 /// from 0 to 10000 where 10000 is 100 percent complete.
 /// <para>This variable is modified by the shredder thread, but
 /// only to be read outside that thread.</para> </summary>
private volatile int progress;
 /// <summary>The components container.</summary>
 private System.ComponentModel.IContainer components;
 /// <summary>The cancel button.</summary>
 private Button button1;
 /// <summary>The progress bar.</summary>
 private ProgressBar progressBar;
 /// <summary>The timer which is used to update the progress bar.</summary>
 private Timer timer1;
 /// <summary>The file being deleted label.</summary>
 private Label fileBeingDeleted;
 /// <summary>The "now deleting" label.</summary>
 private Label label1;

 /// <summary>Initializes a new instance of <see cref='FileShredder.ProgressForm'/>
 /// class.</summary>
 /// <param name='files'>The list of files to delete.</param>
 public ProgressForm(string[] files){
  this.InitializeComponent();
  this.files=files;
 }

 /// <summary>Gets a new random file name.</summary>
 /// <param name='fileName'>The existing file or folder to rename.</param>
 /// <returns>A new file name.</returns>
 public string GetNewRandomName(string fileName){
  // Eight characters, a dot and three more, each drawn from 36 upper-case letters and digits.
  string charSet="ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789";
  var name=new System.Text.StringBuilder();
  for(int i=0;i<8;i++){
   name.Append(charSet[this.random.Next(charSet.Length)]);
  }
  name.Append('.');
  for(int i=0;i<3;i++){
   name.Append(charSet[this.random.Next(charSet.Length)]);
  }
  string path=Path.GetFullPath(fileName);
  string directory=Path.GetDirectoryName(path);
  // A root path has no parent directory, so it is returned unchanged.
  if(directory==null){ return fileName; }
  return Path.Combine(directory,name.ToString());
 }

 /// <summary>Renames a file or folder to a new random file name.</summary>
 /// <param name='fileName'>The existing file or folder to rename.</param>
 /// <returns>The new file name after renaming, if renaming succeeded,
 /// or the old file name if it failed.</returns>
 public string RenameToRandomName(string fileName){
  string newName=this.GetNewRandomName(fileName);
  try {
   if(File.Exists(fileName)){
    File.Move(fileName,newName);
   } else if(Directory.Exists(fileName)){
    Directory.Move(fileName,newName);
   }
   // A path that is neither a file nor a directory also gets the new name back, even though
   // nothing was moved.
   return newName;
  } catch(IOException){
   // When the move fails, the caller shreds or deletes the item under its old name.
   return fileName;
  } catch(UnauthorizedAccessException){
   return fileName;
  }
 }

 /// <summary>Securely deletes a file or directory.</summary>
 /// <param name='file'>The file or directory to delete.</param>
 private void StartFileShred(string file){
  // Set before renaming so the dialog shows the name the user dropped, not the random one.
  this.CurrentFile=file;
  if(File.Exists(file)){
   // Renaming first means the original name is no longer on the file while its contents are
   // overwritten and deleted.
   string newName=this.RenameToRandomName(file);
   Shredder.Shred(newName);
  } else if(Directory.Exists(file)){
   string[] ary;
   try {
    // If a directory cannot be listed, it and its remaining contents are left in place.
    ary=Directory.GetFiles(file);
   } catch(IOException){ return; }
   catch(UnauthorizedAccessException){ return; }
   // Contents are handled first because Directory.Delete below only removes an empty directory.
   foreach(string f in ary){
     this.StartFileShred(f);
   }
   try {
    ary=Directory.GetDirectories(file);
   } catch(IOException){ return; }
   catch(UnauthorizedAccessException){ return; }
   foreach(string f in ary){
     this.StartFileShred(f);
   }
   // The directory itself is renamed only after its contents are gone.
   file=this.RenameToRandomName(file);
   try {
     Directory.Delete(file);
   } catch(IOException){
    // Ignore, perhaps because the directory is nonempty
   }
  }
 }

 /// <summary>Deletes all of the files in the files array.
 /// This method is meant to be executed in a thread.</summary>
 private void ShredderThread(){
    // Cancellation is checked only after a whole top-level item is done, so a large folder is
    // finished before the loop stops.
    for(int i=0; i<this.files.Length; i++){
     string file=this.files[i];
     // After item i the bar value is (i+1)*10000/Length. With 3 items it reads 3333, 6666, then
     // 10000.
     this.StartFileShred(file);
     // progress is updated to a value between 0 and 10000 for the
     // progress bar
     this.progress=(i+1)*10000/this.files.Length;
     // if done is set to true, quit (most likely because the user
     // pushed the Cancel button)
     if(this.done){ break; }
    }
    // Also set after the last item, which tells the timer to close the form.
    this.done=true;
 }

 /// <summary>Handles the form's loading event.</summary>
 /// <param name='sender'>The event sender.</param>
 /// <param name='e'>The event arguments.</param>
 private void ProgressFormLoad(object sender, EventArgs e)
 {
   // Places the dialog 20 pixels right of and below the main form.
   this.Location=new Point(Owner.Location.X+20,Owner.Location.Y+20);
   // Shredding runs off the UI thread. This form learns its state only through progress,
   // CurrentFile and done.
   new System.Threading.Thread(this.ShredderThread).Start();
   this.timer1.Start();
 }

 /// <summary>Handles the timer's tick event.</summary>
 /// <param name='sender'>The event sender.</param>
 /// <param name='e'>The event arguments.</param>
 private void Timer1Tick(object sender, EventArgs e)
 {
   // Polled every 20 ms from values written by the worker thread.
   this.fileBeingDeleted.Text=Path.GetFileName(this.CurrentFile);
   this.progressBar.Value=this.progress;
   if(this.done){
     this.Close();
   }
 }

 /// <summary>Handles the button1's click event.</summary>
 /// <param name='sender'>The event sender.</param>
 /// <param name='e'>The event arguments.</param>
 private void Button1Click(object sender, EventArgs e)
 {
   // Only asks the worker to stop; it finishes the item it is on first.
   this.done=true;
 }

 /// <summary>Releases the unmanaged resources used by the <see
 /// cref='FileShredder.ProgressForm'/> and optionally releases the managed
 /// resources.</summary>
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
  this.progressBar=new ProgressBar();
  this.label1=new Label();
  this.fileBeingDeleted=new Label();
  this.timer1=new Timer(this.components);
  this.button1=new Button();
  this.SuspendLayout();
  this.progressBar.Location=new Point(12,12);
  this.progressBar.Maximum=10000;
  this.progressBar.Name="progressBar";
  this.progressBar.Size=new Size(299,23);
  this.progressBar.TabIndex=0;
  this.label1.Location=new Point(12,38);
  this.label1.Name="label1";
  this.label1.Size=new Size(214,20);
  this.label1.TabIndex=1;
  this.label1.Text="Now deleting";
  this.fileBeingDeleted.AutoEllipsis=true;
  this.fileBeingDeleted.Location=new Point(12,58);
  this.fileBeingDeleted.Name="fileBeingDeleted";
  this.fileBeingDeleted.Size=new Size(299,23);
  this.fileBeingDeleted.TabIndex=2;
  this.timer1.Interval=20;
  this.timer1.Tick+=new EventHandler(this.Timer1Tick);
  this.button1.DialogResult=DialogResult.Cancel;
  this.button1.Location=new Point(236,84);
  this.button1.Name="button1";
  this.button1.Size=new Size(75,23);
  this.button1.TabIndex=3;
  this.button1.Text="Cancel";
  this.button1.UseVisualStyleBackColor=true;
  this.button1.Click+=new EventHandler(this.Button1Click);
  this.AutoScaleDimensions=new SizeF(6F,13F);
  this.AutoScaleMode=AutoScaleMode.Font;
  this.CancelButton=this.button1;
  this.ClientSize=new Size(323,118);
  this.ControlBox=false;
  this.Controls.Add(this.button1);
  this.Controls.Add(this.fileBeingDeleted);
  this.Controls.Add(this.label1);
  this.Controls.Add(this.progressBar);
  this.FormBorderStyle=FormBorderStyle.FixedDialog;
  this.MaximizeBox=false;
  this.MinimizeBox=false;
  this.Name="ProgressForm";
  this.Text="ProgressForm";
  this.Load+=new EventHandler(this.ProgressFormLoad);
  this.ResumeLayout(false);
 }
}
}
