using System;
using System.Windows.Forms;

namespace FileShredder {
/// <summary>Starts the program.</summary>
public static class Program {
 /// <summary>Shows the main form until it is closed.</summary>
 [STAThread]
 public static void Main(){
  Application.Run(new MainForm());
 }
}
}
