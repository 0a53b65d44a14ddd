/*
 * Drops paths on MainForm, runs ProgressForm directly and calls Shredder.Shred, all against a
 * fresh random folder under the temp path. Dialogs are modal, so a WinForms timer started in the
 * constructor answers each message box with the current answer and records its text. WaitFor pumps
 * messages so that timer and the forms' own callbacks can run. Tests run one at a time because
 * they share Application.OpenForms and the thread's capability bits.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using FileShredder;
using PeterO;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization=true)]

public class ShredderTests : IDisposable {
 /// <summary>MainForm with a way to drop paths on it as another program does.</summary>
 private class DropForm : MainForm {
  /// <summary>
  /// Calls the protected OnDragDrop with a FileDrop data object, so the form's drop handling runs
  /// without a real drag; key state and coordinates are zero.
  /// </summary>
  public void Drop(params string[] paths){
   this.OnDragDrop(new DragEventArgs(new DataObject(DataFormats.FileDrop,paths),0,0,0,
                   DragDropEffects.Copy,DragDropEffects.Copy));
  }
 }

 /// <summary>
 /// Each test instance gets its own folder, which the constructor creates and Dispose deletes with
 /// everything in it.
 /// </summary>
 private readonly string dir=Path.Combine(Path.GetTempPath(),Path.GetRandomFileName());
 private readonly List<string> messages=new List<string>();
 /// <summary>
 /// A WinForms timer ticks on the UI thread, so it still fires while a modal box runs its own
 /// message loop.
 /// </summary>
 private readonly System.Windows.Forms.Timer answerer=new System.Windows.Forms.Timer{Interval=50};
 /// <summary>
 /// Stays No unless a test sets Yes before dropping.
 /// </summary>
 private DialogResult answer=DialogResult.No;
 private readonly DateTime started=DateTime.Now;

 public ShredderTests(){
  Directory.CreateDirectory(dir);
  // Answers each message box and keeps its text; Mono's message box holds it only in this field.
  this.answerer.Tick+=(s,e)=>{
   // Copies the open forms first, because setting DialogResult on a modal form closes it while the
   // loop runs.
   foreach(Form f in Application.OpenForms.Cast<Form>().ToList()){
    FieldInfo text=f.GetType().GetField("msgbox_text",BindingFlags.NonPublic|BindingFlags.Instance);
    if(text!=null && f.Visible){
     this.messages.Add((string)text.GetValue(f));
     f.DialogResult=this.answer;
    }
    // A progress dialog whose worker never ends is closed, so the test fails instead of hanging.
    if(f is ProgressForm && DateTime.Now>this.started.AddSeconds(60)){ f.Close(); }
   }
  };
  this.answerer.Start();
 }

 public void Dispose(){
  this.answerer.Dispose();
  Directory.Delete(dir,true);
 }

 /// <summary>
 /// Creates any parent folders and fills the file with 'x' bytes; the overwrite test counts those
 /// bytes.
 /// </summary>
 private string MakeFile(string name,int size=100){
  string f=Path.Combine(dir,name);
  Directory.CreateDirectory(Path.GetDirectoryName(f));
  File.WriteAllBytes(f,Enumerable.Repeat((byte)'x',size).ToArray());
  return f;
 }

 /// <summary>Pumps messages until the condition holds or the seconds pass.</summary>
 private static bool WaitFor(Func<bool> condition,int seconds=20){
  // The result is the condition checked once more at the end; WaitFor(()=>false,1) just pumps
  // messages for one second.
  DateTime limit=DateTime.Now.AddSeconds(seconds);
  while(!condition() && DateTime.Now<limit){
   Application.DoEvents();
   Thread.Sleep(10);
  }
  return condition();
 }

 /// <summary>Turns on or off this thread's right to read and write any file, so that a folder's
 /// own rights hold for root too. Threads that it starts take the same setting.</summary>
 private static void OverrideRights(bool on){
  // This version takes two data entries, hence the array of two; Pid 0 means the calling thread.
  var header=new CapHeader{Version=0x20080522};
  var data=new CapData[2];
  capget(ref header,data);
  // Bits 1 and 2 are CAP_DAC_OVERRIDE and CAP_DAC_READ_SEARCH.
  data[0].Effective=on ? data[0].Effective|6u : data[0].Effective&~6u;
  // Permitted and inheritable sets go back exactly as capget read them; only the effective bits
  // change.
  capset(ref header,data);
 }

 [StructLayout(LayoutKind.Sequential)]
 private struct CapHeader { public uint Version; public int Pid; }
 [StructLayout(LayoutKind.Sequential)]
 private struct CapData { public uint Effective,Permitted,Inheritable; }
 [DllImport("libc")]
 private static extern int capget(ref CapHeader header,[In,Out] CapData[] data);
 [DllImport("libc")]
 private static extern int capset(ref CapHeader header,CapData[] data);

 [Theory]
 [InlineData(false)]
 [InlineData(true)]
 public void DroppedFilesAndFoldersAreConfirmedAndShredded(bool lockedSubfolder){
  // keep.txt is never dropped and must survive.
  string a=MakeFile("a.txt"),keep=MakeFile("keep.txt");
  MakeFile("folder/inner/b.txt");
  string folder=Path.Combine(dir,"folder");
  if(lockedSubfolder){
   // A subfolder that cannot be listed stays, with the folder that holds it.
   MakeFile("folder/locked/c.txt");
   Process.Start("chmod","000 "+Path.Combine(folder,"locked")).WaitForExit();
  }
  this.answer=DialogResult.Yes;
  using(var form=new DropForm()){
   form.Show();
   // Turned off so the chmod 000 folder truly can't be listed even as root; the finally turns it
   // back on so Dispose can delete that folder.
   OverrideRights(false);
   try {
    // The path that doesn't exist must not appear in the question, which lists only the folder and
    // a.txt.
    form.Drop(folder,a,Path.Combine(dir,"missing"));
    // Only the main form left open means the progress dialog has closed.
    Assert.True(WaitFor(()=>this.messages.Count>0 && Application.OpenForms.Count==1));
   } finally {
    OverrideRights(true);
   }
  }
  string nl=Environment.NewLine;
  Assert.Equal(new[]{"Are you sure you want to delete the following?"+nl+nl+folder+nl+a+nl},
               this.messages);
  Assert.True(File.Exists(keep));
  // With the locked subfolder, "folder" remains holding just "locked"; inner and b.txt are gone.
  string[] left=Directory.GetFileSystemEntries(dir).Where(p=>p!=keep).ToArray();
  if(lockedSubfolder){
   Assert.Equal(new[]{"locked"},
                Directory.GetFileSystemEntries(Assert.Single(left)).Select(Path.GetFileName));
  } else {
   Assert.Empty(left);
  }
 }

 [Theory]
 [InlineData(2,true,"Are you sure you want to delete the following?")]
 [InlineData(10,true,"Are you sure you want to delete these 10 files?")]
 [InlineData(2,false,null)]
 public void AnswerNoOrNothingThereLeavesEverything(int count,bool exist,string question){
  string[] paths=Enumerable.Range(0,count).Select(i=>Path.Combine(dir,i+".txt")).ToArray();
  if(exist){
   foreach(string p in paths){ MakeFile(Path.GetFileName(p)); }
  }
  using(var form=new DropForm()){
   form.Show();
   form.Drop(paths);
   // With no files no box is expected, so waiting one second is enough.
   WaitFor(()=>this.messages.Count>0,question==null ? 1 : 20);
   // One more second, so any deleting that began after the No answer would show up.
   WaitFor(()=>false,1);
  }
  if(question==null){
   Assert.Empty(this.messages);
  } else {
   Assert.StartsWith(question,Assert.Single(this.messages));
   Assert.Equal(paths.Length,Directory.GetFiles(dir).Length);
  }
 }

 [Fact]
 public void CancelStopsAfterTheItemInHand(){
  // Twenty million bytes keeps the first item in hand long enough for the click to land.
  string big=MakeFile("big.bin",20000000),b=MakeFile("b.txt"),c=MakeFile("c.txt");
  using(var owner=new Form())
  using(var prog=new ProgressForm(new[]{big,b,c}))
  using(var click=new System.Windows.Forms.Timer{Interval=10}){
   click.Tick+=(s,e)=>{
    // A non-empty CurrentFile means work on an item has begun; stopping the timer makes the click
    // happen once.
    if(prog.CurrentFile.Length>0){
     click.Stop();
     ((Button)prog.Controls["button1"]).PerformClick();
    }
   };
   owner.Show();
   click.Start();
   prog.ShowDialog(owner);
  }
  Assert.True(WaitFor(()=>Directory.GetFiles(dir).Length<=2));
  WaitFor(()=>false,1);
  // Sorting makes the check independent of listing order.
  Assert.Equal(new[]{b,c},Directory.GetFiles(dir).OrderBy(f=>f));
 }

 [Fact]
 public void RenameGivesARandomNameInTheSameFolder(){
  string f=MakeFile("a.txt");
  // An empty list suffices, as only the rename method is used.
  using(var prog=new ProgressForm(new string[0])){
   string renamed=prog.RenameToRandomName(f);
   Assert.Matches("^[A-Z0-9]{8}\\.[A-Z0-9]{3}$",Path.GetFileName(renamed));
   // The folder holds just the new name, so the file was moved, not copied.
   Assert.Equal(new[]{renamed},Directory.GetFiles(dir));
  }
 }

 [Theory]
 [InlineData(false)]
 [InlineData(true)]
 public void ShredOverwritesTheBytesThenDeletes(bool readOnly){
  string f=MakeFile("a.txt",10000),link=Path.Combine(dir,"link");
  // A hard link keeps the bytes readable after the file's name is gone.
  Process.Start("ln",f+" "+link).WaitForExit();
  if(readOnly){ File.SetAttributes(f,FileAttributes.ReadOnly); }
  Shredder.Shred(f);
  Assert.False(File.Exists(f));
  byte[] bytes=File.ReadAllBytes(link);
  Assert.Equal(10000,bytes.Length);
  // Fewer than 1000 of the 10000 bytes still 'x' shows the content was overwritten through the
  // shared data before the name was removed.
  Assert.True(bytes.Count(x=>x=='x')<1000);
 }

 [Fact]
 public void ShredIgnoresAMissingPath(){
  // Passes as long as no exception is thrown.
  Shredder.Shred(Path.Combine(dir,"missing"));
 }
}
