' Provides a form that deletes files in a chosen folder that match a wildcard, optionally
' searching subfolders and keeping files younger than a days/minutes age. Start validates the
' inputs, locks the controls and launches BeginShredder on a background thread, with the settings
' packed into a clsThreadingObj. That thread reports back through setProgress, setStatusText and
' shredderCompleted, each of which re-invokes itself on the UI thread. workerThread is the shared
' state: it is non-Nothing only while a run is active, and both completion and Cancel clear it and
' restore the controls. Command-line switches read at Load prefill the fields, and /silent starts
' the run when the form is shown and closes the form afterwards.
Imports System.IO
Imports System.Threading

Namespace FileShredder
Public Class frmMain

#Region "Delegates"

    ''' <summary>
    ''' These delegates let the worker thread pass the three UI-update methods to Control.Invoke, so
    ''' their signatures must match those methods exactly.
    ''' </summary>
    Private Delegate Sub setProgressSub(ByVal value As Integer)
    Private Delegate Sub setStatusTextSub(ByVal msg As String)
    Private Delegate Sub shredderCompletedSub(ByVal filesShredded As Integer, ByVal filesIgnored As Integer, ByVal filesRemaining As Integer, ByVal ex As Exception)

#End Region

#Region "Variables"

    ''' <summary>
    ''' Set in btnStart_Click and cleared on completion or cancel. setProgress uses it to tell
    ''' whether a run is still live.
    ''' </summary>
    Private workerThread As Thread = Nothing
    ''' <summary>
    ''' Set from /silent at load. When true, message boxes are suppressed and the form closes after
    ''' a validation failure, a cancel or completion.
    ''' </summary>
    Private silentMode As Boolean = False

#End Region

#Region "Properties"

    ''' <summary>
    ''' Stamped when Start launches a run. shredderCompleted subtracts it from the end time to build
    ''' the Total Time line.
    ''' </summary>
    Private shredderBegin As DateTime = Nothing

#End Region

#Region "Command Line Arguments"

    ''' <summary>
    ''' Switch names are matched exactly against the command-line arguments. The folder, wildcard
    ''' and both age switches take the next argument as their value.
    ''' </summary>
    Private Const FOLDER_CMDLINEARG As String = "/folder"
    Private Const WILDCARD_CMDLINEARG As String = "/wildcard"
    Private Const SUBFOLDERS_CMDLINEARG As String = "/subfolders"
    Private Const FILEAGE_CMDLINEARG As String = "/fileage"
    Private Const FILEAGEMIN_CMDLINEARG As String = "/fileagemin"
    Private Const SILENT_CMDLINEARG As String = "/silent"

#End Region

#Region "Common"

    ''' <summary>
    ''' Sets both the form cursor and UseWaitCursor so the wait cursor also shows over child
    ''' controls. Passing false restores the arrow.
    ''' </summary>
    Private Sub _showWaitCursor(ByVal bShow As Boolean)

        If bShow Then
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
        Else
            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

#End Region

#Region "File Deletion Thread"

    ''' <summary>
    ''' Worker-thread body. It unpacks the five settings in the order btnStart_Click packed them
    ''' (folder, wildcard, recurse flag, age days, age minutes), lists the matching files, then
    ''' deletes each one that passes the age test.
    ''' </summary>
    Private Sub BeginShredder(ByVal threadObj As Object)

        Dim tObj As clsThreadingObj = CType(threadObj, clsThreadingObj)

        Dim sInputPath As String = CStr(tObj.arg0)
        Dim sFileWildcard As String = CStr(tObj.arg1)
        Dim bSubfolders As Boolean = CBool(tObj.arg2)
        Dim nAgeDays As Integer = CInt(tObj.arg3)
        Dim nAgeMinutes As Integer = CInt(tObj.arg4)

        Try
            ' The whole file list is gathered up front. A bad folder or pattern throws here and
            ' goes to the outer handler, which reports it with zero counts.
            Dim fArray() As String = _
                Directory.GetFiles(sInputPath, _
                sFileWildcard, _
                CInt(IIf(bSubfolders, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)))

            ' Listing counts as the first 5 percent. The one-second pause keeps the found count
            ' visible before deletion begins.
            setProgress(5)
            setStatusText(String.Format("Found {0} file(s).", fArray.Length.ToString("###,##0")))
            Thread.Sleep(1000)

            Dim countDeleted As Integer = 0
            Dim countIgnored As Integer = 0
            Dim countErrors As Integer = 0
            ' The remaining 95 percent is spread evenly over the files. With 4 files each step is
            ' 23.75, so the bar reads 29, 52, 76 and 100 after rounding. With no files the step is
            ' infinite, but the loop never runs and the bar stays at 5.
            Dim nLimit As Integer = 95
            Dim nInterval As Double = nLimit / fArray.Length

            Dim nCurrentProgress As Double = 5

            For Each f As String In fArray

                Try
                    ' A file is deleted once its creation time plus the configured age is earlier
                    ' than now. When both parts are set they add together: 1 day and 30 minutes
                    ' deletes a file created 1 day 31 minutes ago and counts one created 1 day 10
                    ' minutes ago as ignored. With both at zero, every listed file is deleted.
                    If nAgeDays > 0 And nAgeMinutes > 0 Then
                        If File.GetCreationTime(f).AddDays(nAgeDays).AddMinutes(nAgeMinutes).Ticks < Now.Ticks Then
                            File.Delete(f)
                            countDeleted += 1
                        Else
                            countIgnored += 1
                        End If
                    ElseIf nAgeDays > 0 Then
                        If File.GetCreationTime(f).AddDays(nAgeDays).Ticks < Now.Ticks Then
                            File.Delete(f)
                            countDeleted += 1
                        Else
                            countIgnored += 1
                        End If
                    ElseIf nAgeMinutes > 0 Then
                        If File.GetCreationTime(f).AddMinutes(nAgeMinutes).Ticks < Now.Ticks Then
                            File.Delete(f)
                            countDeleted += 1
                        Else
                            countIgnored += 1
                        End If
                    Else

                        File.Delete(f)
                        countDeleted += 1
                    End If
                Catch
                    ' Any exception from reading the creation time or deleting is counted here and
                    ' the loop moves on. This count is passed in the third slot of
                    ' shredderCompleted. An abort raised during a file still propagates past this
                    ' handler to the outer one.
                    countErrors += 1
                End Try

                ' Progress advances for every file, whether it was deleted, ignored or failed.
                nCurrentProgress = nCurrentProgress + nInterval
                setProgress(CInt(nCurrentProgress))

            Next

            setStatusText("File Shredder complete!")
            shredderCompleted(countDeleted, countIgnored, countErrors, Nothing)

        Catch ex As Exception
            ' Only report to user when unexpected error occurred, NOT abort error!
            If Not TypeOf (ex) Is ThreadAbortException Then _
                shredderCompleted(0, 0, 0, ex)
        End Try

    End Sub

#End Region

#Region "Processing Completed"

    ''' <summary>
    ''' Ends up on the UI thread, using Invoke if needed. It clears workerThread, restores the idle
    ''' layout and re-enables the age boxes only if the age checkbox is ticked. It then shows a
    ''' summary or error box, or closes the form in silent mode.
    ''' </summary>
    Public Sub shredderCompleted(ByVal filesShredded As Integer, ByVal filesIgnored As Integer, ByVal filesRemaining As Integer, ByVal ex As Exception)

        If Me.InvokeRequired Then
            Dim d As New shredderCompletedSub(AddressOf shredderCompleted)
            Me.Invoke(d, New Object() {filesShredded, filesIgnored, filesRemaining, ex})
        Else
            workerThread = Nothing
            lblStatus.Text = "Ready"
            lblCancel.Visible = False
            pbarStatus.Visible = False
            txtInput.Enabled = True
            btnBrowse.Enabled = True
            txtWildcard.Enabled = True
            chkSubfolders.Enabled = True
            chkAge.Enabled = True
            If chkAge.Checked Then txtAgeDays.Enabled = True
            If chkAge.Checked Then txtAgeMinutes.Enabled = True
            btnStart.Enabled = True
            btnClose.Enabled = True
            _showWaitCursor(False)

            If Not silentMode Then
                If ex Is Nothing Then
                    Dim endTime As DateTime = Now
                    ' Only hours, minutes and seconds are shown, so any whole days in the span are
                    ' left out.
                    Dim ts As TimeSpan = endTime.Subtract(shredderBegin)

                    MessageBox.Show( _
                         "File Shredder completed." & vbCrLf & vbCrLf & _
                         "Files Shredded: " & filesShredded.ToString("#,##0") & vbCrLf & _
                         "Files Ignored: " & filesIgnored.ToString("#,##0") & vbCrLf & _
                         "Files Remaining: " & filesRemaining.ToString("#,##0") & vbCrLf & vbCrLf & _
                         "Total Time: " & ts.Hours.ToString("#0") & "h " & ts.Minutes.ToString("#0") & "m " & ts.Seconds.ToString("#0") & "s" _
                         , Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show( _
                        "Unable to complete the File Shredder operation." & vbCrLf & vbCrLf & _
                        "Reason: " & ex.Message, _
                            Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                btnStart.Focus()
            Else
                Close()
            End If


        End If

    End Sub

#End Region

#Region "Set Progress"

    ''' <summary>
    ''' Clamps the value to 0–100 and, on the UI thread, writes it to the bar. Non-zero values are
    ''' dropped once workerThread is Nothing, so updates queued by a finished or cancelled thread
    ''' don't move the bar. Zero always passes, so Start can reset the bar before the thread exists.
    ''' </summary>
    Public Sub setProgress(ByVal value As Integer)

        If Me.InvokeRequired Then
            Dim d As New setProgressSub(AddressOf setProgress)
            Me.Invoke(d, New Object() {value})
        Else
            If value < 0 Then
                value = 0
            ElseIf value > 100 Then
                value = 100
            End If

            If value = 0 Or Not (workerThread Is Nothing) Then
                SyncLock Me.pbarStatus
                    Me.pbarStatus.Value = value
                End SyncLock
            End If

        End If

    End Sub

#End Region

#Region "Set Status Text"

    ''' <summary>
    ''' Marshals to the UI thread like setProgress. Invoke blocks the worker until the label has
    ''' been set.
    ''' </summary>
    Public Sub setStatusText(ByVal msg As String)
        If Me.InvokeRequired Then
            Dim d As New setStatusTextSub(AddressOf setStatusText)
            Me.Invoke(d, New Object() {msg})
        Else
            lblStatus.Text = msg
        End If
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A disabled Start button marks a run in progress, so closing the form first goes through
        ' the cancel path to stop the worker.
        If btnStart.Enabled = False Then lblCancel.PerformClick()

    End Sub

#End Region

#Region "'Cancel' Clicked"

    Private Sub lblCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCancel.Click

        If Not workerThread Is Nothing Then


            ' Aborting raises ThreadAbortException in BeginShredder. Its outer handler stays
            ' silent, so this handler restores the UI itself instead of shredderCompleted.
            workerThread.Abort()
            ' Clearing the field before pumping messages makes setProgress ignore any update the
            ' worker had already queued.
            workerThread = Nothing
            ' The brief sleep and DoEvents let queued UI calls from the worker run before the
            ' controls are reset.
            Thread.Sleep(100)
            Application.DoEvents()


            lblStatus.Text = "Ready"
            lblCancel.Visible = False
            pbarStatus.Visible = False
            txtInput.Enabled = True
            btnBrowse.Enabled = True
            txtWildcard.Enabled = True
            chkSubfolders.Enabled = True
            chkAge.Enabled = True
            If chkAge.Checked Then txtAgeDays.Enabled = True
            If chkAge.Checked Then txtAgeMinutes.Enabled = True
            btnStart.Enabled = True
            btnClose.Enabled = True

            btnStart.Focus()
            _showWaitCursor(False)

            ' In silent mode a cancel closes the form, just as completion does.
            If silentMode Then Close()

        End If

    End Sub


#End Region

#Region "Browse Folder - GOT/LOST Focus Events"

    ''' <summary>
    ''' The input label and Browse button turn bold while either the text box or the button has
    ''' focus, and turn regular when focus leaves.
    ''' </summary>
    Private Sub txtInput_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.GotFocus
        lblInput.Font = New System.Drawing.Font(lblInput.Font, System.Drawing.FontStyle.Bold)
        btnBrowse.Font = New System.Drawing.Font(btnBrowse.Font, System.Drawing.FontStyle.Bold)
    End Sub

    Private Sub txtInput_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInput.LostFocus
        lblInput.Font = New System.Drawing.Font(lblInput.Font, System.Drawing.FontStyle.Regular)
        btnBrowse.Font = New System.Drawing.Font(btnBrowse.Font, System.Drawing.FontStyle.Regular)
    End Sub

    Private Sub btnBrowse_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.GotFocus
        lblInput.Font = New System.Drawing.Font(lblInput.Font, System.Drawing.FontStyle.Bold)
        btnBrowse.Font = New System.Drawing.Font(btnBrowse.Font, System.Drawing.FontStyle.Bold)
    End Sub

    Private Sub btnBrowse_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.LostFocus
        lblInput.Font = New System.Drawing.Font(lblInput.Font, System.Drawing.FontStyle.Regular)
        btnBrowse.Font = New System.Drawing.Font(btnBrowse.Font, System.Drawing.FontStyle.Regular)
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' The dialog opens at the typed folder, and only an OK result overwrites the text.
        fldrInput.SelectedPath = txtInput.Text

        If fldrInput.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtInput.Text = fldrInput.SelectedPath
        End If

        ' Whatever current directory the dialog left behind, it is put back to the application
        ' folder.
        Environment.CurrentDirectory = Application.StartupPath

    End Sub

#End Region

#Region "Wildcard - GOT/LOST Focus Events"

    Private Sub txtWildcard_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWildcard.GotFocus
        lblWildcard.Font = New System.Drawing.Font(lblWildcard.Font, System.Drawing.FontStyle.Bold)
    End Sub

    Private Sub txtWildcard_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWildcard.LostFocus
        lblWildcard.Font = New System.Drawing.Font(lblWildcard.Font, System.Drawing.FontStyle.Regular)
    End Sub

#End Region

#Region "'Start' Clicked"

    ''' <summary>
    ''' Validates folder, wildcard and ages in that order, stopping at the first failure. On failure
    ''' it closes in silent mode, otherwise it warns and focuses the field. If all pass, it locks
    ''' the inputs, resets progress and starts the worker.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click

        If txtInput.Text.Trim = "" Then

            If silentMode Then
                Close()
            Else
                MessageBox.Show( _
                    "Missing the input folder location." & vbCrLf & vbCrLf & _
                    "Please choose the input folder and try again.", _
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtInput.Focus()
            End If

            Exit Sub

        End If

        If txtWildcard.Text.Trim = "" Then

            If silentMode Then
                Close()
            Else
                MessageBox.Show( _
                    "Missing the wildcard." & vbCrLf & vbCrLf & _
                    "Please type the wildcard and try again.", _
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtWildcard.Focus()
            End If

            Exit Sub

        End If

        ' Only numeric text below zero is rejected here. Non-numeric text passes, and Val later
        ' reads its leading number, so "abc" becomes 0 and "12x" becomes 12.
        If chkAge.Checked And IsNumeric(txtAgeDays.Text) And Val(txtAgeDays.Text.Trim) < 0 Then

            If silentMode Then
                Close()
            Else
                MessageBox.Show( _
                    "Invalid file age (day) entered. Must be zero or greater." & vbCrLf & vbCrLf & _
                    "Please type the file age (day) and try again.", _
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtAgeDays.Focus()
            End If

            Exit Sub

        End If

        If chkAge.Checked And IsNumeric(txtAgeMinutes.Text) And Val(txtAgeMinutes.Text.Trim) < 0 Then

            If silentMode Then
                Close()
            Else
                MessageBox.Show( _
                    "Invalid file age (minute) entered. Must be zero or greater." & vbCrLf & vbCrLf & _
                    "Please type the file age (minute) and try again.", _
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtAgeMinutes.Focus()
            End If

            Exit Sub

        End If

        ' Inputs stay locked until shredderCompleted or the cancel handler re-enables them.
        ' FormClosing reads a disabled Start button as "running".
        txtInput.Enabled = False
        btnBrowse.Enabled = False
        txtWildcard.Enabled = False
        chkSubfolders.Enabled = False
        chkAge.Enabled = False
        txtAgeDays.Enabled = False
        txtAgeMinutes.Enabled = False
        btnStart.Enabled = False
        btnClose.Enabled = False

        setStatusText("Starting shredder...")

        ' Called before the thread exists, which is why setProgress always accepts 0.
        setProgress(0)


        pbarStatus.Visible = True

        lblCancel.Visible = True

        _showWaitCursor(True)

        shredderBegin = Now


        ' Values are copied off the controls on the UI thread so the worker never reads controls.
        ' Ages are 0 when the checkbox is clear, which BeginShredder treats as no age filter.
        Dim sInputPath As String = txtInput.Text
        Dim sFileWildcard As String = txtWildcard.Text.Trim
        Dim bSubFolders As Boolean = chkSubfolders.Checked
        Dim nAgeDays As Integer = CInt(IIf(chkAge.Checked, Val(txtAgeDays.Text.Trim), 0))
        Dim nAgeMinutes As Integer = CInt(IIf(chkAge.Checked, Val(txtAgeMinutes.Text.Trim), 0))

        workerThread = New Thread(AddressOf BeginShredder)
        ' A background thread does not keep the process alive after the form closes.
        workerThread.IsBackground = True
        ' The argument order must match the arg0–arg4 unpacking in BeginShredder.
        workerThread.Start(New clsThreadingObj(sInputPath, sFileWildcard, bSubFolders, nAgeDays, nAgeMinutes))

    End Sub

#End Region

#Region "'Close' Clicked"

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

#Region "Form Load (Read Command Line Args)"

    ''' <summary>
    ''' Each value switch takes the following argument and is skipped when it is the last one.
    ''' Matching is exact and case-sensitive. /subfolders and /silent are flags, set by their
    ''' presence alone.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sInputFolder As String = ""
        Dim sFileWildcard As String = ""
        Dim bSubfolders As Boolean = True
        Dim sAge As String = ""
        Dim sAgeMin As String = ""

        ' *** Read Command Line Arguments ***
        With My.Application.CommandLineArgs

            If .Contains(FOLDER_CMDLINEARG) Then
                If .IndexOf(FOLDER_CMDLINEARG) + 1 < .Count Then _
                    sInputFolder = .Item(.IndexOf(FOLDER_CMDLINEARG) + 1)
            End If

            If .Contains(WILDCARD_CMDLINEARG) Then
                If .IndexOf(WILDCARD_CMDLINEARG) + 1 < .Count Then _
                    sFileWildcard = .Item(.IndexOf(WILDCARD_CMDLINEARG) + 1)
            End If

            ' Without /subfolders the checkbox is unchecked, overriding its designer state.
            bSubfolders = .Contains(SUBFOLDERS_CMDLINEARG)

            If .Contains(FILEAGE_CMDLINEARG) Then
                If .IndexOf(FILEAGE_CMDLINEARG) + 1 < .Count Then _
                    sAge = .Item(.IndexOf(FILEAGE_CMDLINEARG) + 1)
            End If

            If .Contains(FILEAGEMIN_CMDLINEARG) Then
                If .IndexOf(FILEAGEMIN_CMDLINEARG) + 1 < .Count Then _
                    sAgeMin = .Item(.IndexOf(FILEAGEMIN_CMDLINEARG) + 1)
            End If

            silentMode = .Contains(SILENT_CMDLINEARG)

        End With

        With txtInput
            If sInputFolder <> "" Then .Text = sInputFolder
        End With

        With txtWildcard
            If sFileWildcard <> "" Then .Text = sFileWildcard
        End With

        With chkSubfolders
            .Checked = bSubfolders
        End With

        With txtAgeDays
            ' A numeric age value ticks the age checkbox, whose CheckedChanged handler enables
            ' both age boxes. Non-numeric values are ignored.
            If Not sAge = "" And IsNumeric(sAge) Then
                chkAge.Checked = True
                .Text = sAge
            End If
        End With

        With txtAgeMinutes
            If Not sAgeMin = "" And IsNumeric(sAgeMin) Then
                chkAge.Checked = True
                .Text = sAgeMin
            End If
        End With

    End Sub

#End Region

#Region "Form Shown (Use Command Line Args)"

    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shown fires after Load has filled the fields, so a silent run starts with the
        ' command-line settings.
        If silentMode Then btnStart.PerformClick()
    End Sub

#End Region

#Region "Age Checkbox Edit - Enable/Disable"

    Private Sub chkAge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAge.CheckedChanged
        ' Both age boxes follow the checkbox. Focus goes to the days box when they become enabled.
        txtAgeDays.Enabled = chkAge.Checked
        txtAgeMinutes.Enabled = chkAge.Checked
        If txtAgeDays.Enabled Then
            txtAgeDays.Focus()
        ElseIf txtAgeMinutes.Enabled Then
            txtAgeMinutes.Focus()
        End If

    End Sub

#End Region

#Region "Age Day Text Edit - Numeric Only"

    Private Sub txtAgeDays_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAgeDays.KeyPress
        ' Swallows every key except Backspace (code 8) and the digits 0–9 (codes 48–57), so a
        ' minus sign can't be typed.
        If Not Asc(e.KeyChar) = 8 And (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) Then
            e.Handled = True
        End If
    End Sub

#End Region

#Region "Age Minute Text Edit - Numeric Only"

    Private Sub txtAgeMinutes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAgeMinutes.KeyPress
        ' Same filter as the days box: only Backspace and digits get through.
        If Not Asc(e.KeyChar) = 8 And (Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57) Then
            e.Handled = True
        End If
    End Sub

#End Region

End Class
End Namespace
