Imports System.Reflection
Imports System.Threading
Imports FileShredder

''' <summary>
''' Shows a frmMain as the program does and closes each message box it raises, keeping the text.
''' </summary>
Friend Class FormDriver
    Implements IDisposable

    Public ReadOnly Form As New frmMain
    Public ReadOnly Messages As New List(Of String)
    Private WithEvents closer As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        Form.Show()
        closer.Start()
    End Sub

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Mono's message box keeps its text in this field and nowhere else.
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>Pumps messages until the condition holds or the seconds pass.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim limit As DateTime = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < limit
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return condition()
    End Function

    ''' <summary>Clicks Start and waits until the form is given back.</summary>
    Public Function Run() As String
        Messages.Clear()
        Form.btnStart.PerformClick()
        WaitFor(Function() Form.btnStart.Enabled AndAlso Messages.Count > 0)
        Return String.Join(vbLf, Messages)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
        Form.Dispose()
    End Sub

End Class
