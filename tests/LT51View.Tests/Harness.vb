Imports System.Diagnostics
Imports System.Threading

''' <summary>
''' Starts LT51View once, as its own start does (the VB application framework with the default
''' instance as main form), on a thread of its own, and runs test steps on that thread. Stand-ins
''' for the LT51 are started behind socat on a COMn port file in the working folder.
''' </summary>
Public Module Harness
    Private Window As LT51View.frmLT51View
    Public ReadOnly Dialogs As New List(Of String)

    Public Function MainWindow() As LT51View.frmLT51View
        SyncLock Dialogs
            If Window Is Nothing Then
                ' Mono's file dialogs open on the Desktop folder and stop with a warning where it is missing.
                Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Desktop"))
                Dim UiThread As New Thread(Sub() LT51View.My.MyProject.Application.Run(New String() {}))
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.IsBackground = True
                UiThread.Start()
                Dim Waited As Integer = 0
                ' Mono marks the handle created before it records the form's thread; until then
                ' Invoke would run a step on the test's own thread, where the form's timers never tick.
                While Application.OpenForms.Count = 0 OrElse Not Application.OpenForms(0).InvokeRequired
                    Thread.Sleep(50)
                    Waited += 50
                    If Waited > 30000 Then Throw New TimeoutException("LT51View did not start")
                End While
                Window = DirectCast(Application.OpenForms(0), LT51View.frmLT51View)
            End If
            Return Window
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs a step on the program's thread. Each dialog it opens is handed to Answer, which fills
    ''' or clicks it; message boxes are answered with their first button unless Answer says
    ''' otherwise. The text of every dialog lands in Dialogs.
    ''' </summary>
    Public Sub OnUI(ByVal Stepping As Action, Optional ByVal Answer As Func(Of Form, Boolean) = Nothing)
        Dim w As LT51View.frmLT51View = MainWindow()
        w.Invoke(Sub()
                     Dim Watcher As New System.Windows.Forms.Timer With {.Interval = 100}
                     Dim Seen As New Dictionary(Of Form, Integer)
                     AddHandler Watcher.Tick, Sub()
                                                  For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                                      If f Is w OrElse Not f.Visible OrElse TypeOf f Is LT51View.frmPrompt Then Continue For
                                                      If Not Seen.ContainsKey(f) Then Dialogs.Add(DialogText(f))
                                                      Seen(f) = If(Seen.ContainsKey(f), Seen(f) + 1, 0)
                                                      ' Answered once it has settled, and again while it stays open (a dialog
                                                      ' still loading can miss the first click).
                                                      If Seen(f) Mod 20 <> 2 Then Continue For
                                                      ' Answered after the tick, so that a dialog the answer opens gets its own.
                                                      Dim Dialog As Form = f
                                                      w.BeginInvoke(Sub()
                                                                        If Answer Is Nothing OrElse Not Answer(Dialog) Then Click(Dialog, "")
                                                                    End Sub)
                                                  Next
                                              End Sub
                     Watcher.Start()
                     Try
                         Stepping()
                     Finally
                         Watcher.Stop()
                         Watcher.Dispose()
                     End Try
                 End Sub)
    End Sub

    ''' <summary>A message box's text, or a dialog's caption.</summary>
    Public Function DialogText(ByVal f As Form) As String
        Dim Field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If Field IsNot Nothing Then Return CStr(Field.GetValue(f))
        Return f.Text
    End Function

    ''' <summary>Clicks the dialog's button whose text starts with Caption ("" for the first).</summary>
    Public Sub Click(ByVal f As Form, ByVal Caption As String)
        Dim Button = AllControls(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "").StartsWith(Caption, StringComparison.OrdinalIgnoreCase))
        If Button IsNot Nothing Then Button.PerformClick() Else f.Close()
    End Sub

    Public Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>Starts the LT51 stand-in with this state on COMn in the working folder.</summary>
    Public Function StandIn(ByVal State As String, Optional ByVal Port As Integer = 7) As Process
        Dim StateFile As String = Path.GetFullPath("COM" & Port & ".state")
        File.WriteAllText(StateFile, State)
        Dim Exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/LT51StandIn/bin/Debug/net48/LT51StandIn.exe"))
        Dim Socat As Process = Process.Start(New ProcessStartInfo("socat", "PTY,link=COM" & Port & ",raw,echo=0 EXEC:""mono " & Exe & " " & StateFile & """") With {.UseShellExecute = False})
        Dim Waited As Integer = 0
        While Not File.Exists("COM" & Port)
            Thread.Sleep(50)
            Waited += 50
            If Waited > 10000 Then Throw New TimeoutException("socat made no COM" & Port)
        End While
        Return Socat
    End Function

    ''' <summary>Runs xdotool, which moves the mouse and presses keys on the X display, and gives what it printed.</summary>
    Public Function Xdotool(ByVal Arguments As String) As String
        Dim p = Process.Start(New ProcessStartInfo("xdotool", Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Output As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return Output
    End Function

    '''<summary>Ends socat as a user would, so that it removes its port file.</summary>
    Public Sub StopStandIn(ByVal Socat As Process)
        If Not Socat.HasExited Then Process.Start("kill", Socat.Id.ToString()).WaitForExit()
        Socat.WaitForExit()
    End Sub

    ''' <summary>The sample state that ships with the stand-in.</summary>
    Public Function SampleState() As String
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/LT51StandIn/sample.state"))
    End Function

    ''' <summary>Brings this tab to the front, as a user's click does, so that its buttons work.</summary>
    Public Function OnTab(ByVal Tab As Func(Of LT51View.frmLT51View, TabPage)) As LT51View.frmLT51View
        Dim Window = MainWindow()
        OnUI(Sub() Window.TabCtlOpts.SelectedTab = Tab(Window))
        Return Window
    End Function

    ''' <summary>Answers an open or save dialog with this file.</summary>
    Public Function FileChosen(ByVal FileName As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If f.GetType().Name = "MessageBoxForm" Then Return False
                   Dim Names = AllControls(f).OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).ToList()
                   If Names.Count = 0 Then Return False
                   Names(0).Text = Path.GetFullPath(FileName)
                   Click(f, If(f.Text = "Open", "Open", "Save"))
                   Return True
               End Function
    End Function

    ''' <summary>Cancels an open or save dialog.</summary>
    Public Function Cancelled(ByVal f As Form) As Boolean
        Click(f, "Cancel")
        Return True
    End Function

    ''' <summary>Chooses COMn in the USB Port box, as the user does.</summary>
    Public Sub ChoosePort(ByVal Port As Integer, Optional ByVal Answer As Func(Of Form, Boolean) = Nothing)
        OnUI(Sub()
                 Dim Box As ComboBox = MainWindow().cbxUSBPort
                 Box.Items.Clear()
                 Box.Items.AddRange(Directory.GetFiles(".", "COM*").Select(Function(f) Path.GetFileName(f)).Where(Function(n) Not n.Contains(".")).ToArray())
                 Box.SelectedIndex = -1
                 Box.SelectedItem = "COM" & Port
             End Sub, Answer)
    End Sub
End Module

''' <summary>The LT51 stand-in with the sample state, connected on COM7 for a class's tests.</summary>
Public Class SampleUnit
    Implements IDisposable
    Private ReadOnly Socat As Process

    Public Sub New()
        Socat = StandIn(SampleState(), 7)
        ChoosePort(7)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopStandIn(Socat)
    End Sub
End Class
