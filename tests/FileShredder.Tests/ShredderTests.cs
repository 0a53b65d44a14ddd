using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using FileShredder;
using PeterO;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization=true)]

public class ShredderTests : IDisposable {
 /// <summary>MainForm with a way to drop paths on it as another program does.</summary>
 private class DropForm : MainForm {
  public void Drop(params string[] paths){
   this.OnDragDrop(new DragEventArgs(new DataObject(DataFormats.FileDrop,paths),0,0,0,
                   DragDropEffects.Copy,DragDropEffects.Copy));
  }
 }

 private readonly string dir=Path.Combine(Path.GetTempPath(),Path.GetRandomFileName());
 private readonly List<string> messages=new List<string>();
 private readonly System.Windows.Forms.Timer answerer=new System.Windows.Forms.Timer{Interval=50};
 private DialogResult answer=DialogResult.No;

 public ShredderTests(){
  Directory.CreateDirectory(dir);
  // Answers each message box and keeps its text; Mono's message box holds it only in this field.
  this.answerer.Tick+=(s,e)=>{
   foreach(Form f in Application.OpenForms.Cast<Form>().ToList()){
    FieldInfo text=f.GetType().GetField("msgbox_text",BindingFlags.NonPublic|BindingFlags.Instance);
    if(text!=null && f.Visible){
     this.messages.Add((string)text.GetValue(f));
     f.DialogResult=this.answer;
    }
   }
  };
  this.answerer.Start();
 }

 public void Dispose(){
  this.answerer.Dispose();
  Directory.Delete(dir,true);
 }

 private string MakeFile(string name,int size=100){
  string f=Path.Combine(dir,name);
  Directory.CreateDirectory(Path.GetDirectoryName(f));
  File.WriteAllBytes(f,Enumerable.Repeat((byte)'x',size).ToArray());
  return f;
 }

 /// <summary>Pumps messages until the condition holds or the seconds pass.</summary>
 private static bool WaitFor(Func<bool> condition,int seconds=20){
  DateTime limit=DateTime.Now.AddSeconds(seconds);
  while(!condition() && DateTime.Now<limit){
   Application.DoEvents();
   Thread.Sleep(10);
  }
  return condition();
 }

 [Fact]
 public void DroppedFilesAndFoldersAreConfirmedAndShredded(){
  string a=MakeFile("a.txt"),keep=MakeFile("keep.txt");
  MakeFile("folder/inner/b.txt");
  string folder=Path.Combine(dir,"folder");
  this.answer=DialogResult.Yes;
  using(var form=new DropForm()){
   form.Show();
   form.Drop(a,folder,Path.Combine(dir,"missing"));
   Assert.True(WaitFor(()=>this.messages.Count>0 && Application.OpenForms.Count==1));
  }
  string nl=Environment.NewLine;
  Assert.Equal(new[]{"Are you sure you want to delete the following?"+nl+nl+a+nl+folder+nl},
               this.messages);
  Assert.Equal(new[]{keep},Directory.GetFileSystemEntries(dir));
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
   WaitFor(()=>this.messages.Count>0,question==null ? 1 : 20);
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
  string big=MakeFile("big.bin",20000000),b=MakeFile("b.txt"),c=MakeFile("c.txt");
  using(var owner=new Form())
  using(var prog=new ProgressForm(new[]{big,b,c}))
  using(var click=new System.Windows.Forms.Timer{Interval=10}){
   click.Tick+=(s,e)=>{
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
  Assert.Equal(new[]{b,c},Directory.GetFiles(dir).OrderBy(f=>f));
 }

 [Fact]
 public void RenameGivesARandomNameInTheSameFolder(){
  string f=MakeFile("a.txt");
  using(var prog=new ProgressForm(new string[0])){
   string renamed=prog.RenameToRandomName(f);
   Assert.Matches("^[A-Z0-9]{8}\\.[A-Z0-9]{3}$",Path.GetFileName(renamed));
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
  Assert.True(bytes.Count(x=>x=='x')<1000);
 }

 [Fact]
 public void ShredIgnoresAMissingPath(){
  Shredder.Shred(Path.Combine(dir,"missing"));
 }
}
