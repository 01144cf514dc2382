''' <summary>
''' Drives a dialog while its caller's ShowDialog (or the Funciones launcher) runs: a timer on the
''' test thread waits until a form of type T is shown, then runs the test's steps on it. Any message
''' box that appears is closed and its text kept in Messages; a dialog still open after 20 s is
''' closed so the test fails instead of hanging. With UI_SHOTS set, a screenshot of the shown form
''' goes to that folder.
''' </summary>
Public Class UiDriver
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly _watchdog As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly _steps As New List(Of Func(Of Action))
    Private _failure As Exception
    Private _started As Date = Date.Now

    Public Shared Function [When](Of T As System.Windows.Forms.Control)(ByVal act As Action(Of T)) As UiDriver
        Return Start().Then(Of T)(act)
    End Function

    ''' <summary>A driver with no steps yet: it only closes message boxes and stuck dialogs.</summary>
    Public Shared Function Start() As UiDriver
        Dim d As New UiDriver
        AddHandler d._timer.Tick, AddressOf d.Tick
        AddHandler d._watchdog.Tick, AddressOf d.Watch
        d._timer.Start()
        d._watchdog.Start()
        Return d
    End Function

    ''' <summary>Queues more steps, each run once a control of type T is shown.</summary>
    Public Function [Then](Of T As System.Windows.Forms.Control)(ByVal act As Action(Of T)) As UiDriver
        _steps.Add(Function()
                       Dim f As T = Find(Of T)()
                       If f Is Nothing Then Return Nothing
                       Return Sub()
                                  Shot(GetType(T).Name)
                                  act(f)
                              End Sub
                   End Function)
        Return Me
    End Function

    Public Shared Function Find(Of T As System.Windows.Forms.Control)() As T
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If TypeOf f Is T AndAlso f.Visible Then Return CType(CObj(f), T)
            Dim c = FindIn(Of T)(f)
            If c IsNot Nothing Then Return c
        Next
        Return Nothing
    End Function

    Private Shared Function FindIn(Of T As System.Windows.Forms.Control)(ByVal p As System.Windows.Forms.Control) As T
        For Each c As System.Windows.Forms.Control In p.Controls
            If TypeOf c Is T AndAlso c.Visible Then Return CType(CObj(c), T)
            Dim r = FindIn(Of T)(c)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>The control named name anywhere inside parent (designer fields are Friend).</summary>
    Public Shared Function Ctl(Of T As System.Windows.Forms.Control)(ByVal parent As System.Windows.Forms.Control, ByVal name As String) As T
        Return CType(CObj(parent.Controls.Find(name, True)(0)), T)
    End Function

    ''' <summary>Raises Activated, which Xvfb without a window manager never sends.</summary>
    Public Shared Sub Activated(ByVal f As System.Windows.Forms.Form)
        GetType(System.Windows.Forms.Form).GetMethod("OnActivated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {EventArgs.Empty})
    End Sub

    Public Shared Sub Click(ByVal parent As System.Windows.Forms.Control, ByVal name As String)
        CType(parent.Controls.Find(name, True)(0), System.Windows.Forms.IButtonControl).PerformClick()
    End Sub

    ''' <summary>
    ''' Presses a key on the focused control the way the message loop delivers it (SendKeys does
    ''' not reach Mono's queue without a window manager): first the pre-processing chain
    ''' (ProcessCmdKey, dialog keys, AcceptButton, KeyPreview), then KeyDown and, for ch, KeyPress.
    ''' </summary>
    Public Shared Sub Key(ByVal k As System.Windows.Forms.Keys, Optional ByVal ch As Char = Nothing)
        If k = System.Windows.Forms.Keys.Enter AndAlso ch = Nothing Then ch = ChrW(13)
        Dim c = Focused()
        If Deliver(c, System.Windows.Forms.Message.Create(c.Handle, &H100, New IntPtr(k), IntPtr.Zero)) AndAlso ch <> Nothing AndAlso Not c.IsDisposed Then
            Deliver(c, System.Windows.Forms.Message.Create(c.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero))
        End If
    End Sub

    ' Pre-processing first, then the control's window procedure; False when pre-processing took it.
    Private Shared Function Deliver(ByVal c As System.Windows.Forms.Control, ByVal m As System.Windows.Forms.Message) As Boolean
        If c.PreProcessControlMessage(m) = System.Windows.Forms.PreProcessControlState.MessageProcessed Then Return False
        GetType(System.Windows.Forms.Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {m})
        Return True
    End Function

    ''' <summary>Types text into the focused control, one key at a time.</summary>
    Public Shared Sub Type(ByVal text As String)
        For Each ch In text
            Key(If(Char.IsLetterOrDigit(ch), CType(AscW(Char.ToUpper(ch)), System.Windows.Forms.Keys), System.Windows.Forms.Keys.None), ch)
        Next
    End Sub

    Public Shared Function Focused() As System.Windows.Forms.Control
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).Reverse()   ' the last opened is on top
            Dim c = FindFocused(f)
            If c IsNot Nothing Then Return c
        Next
        Return System.Windows.Forms.Form.ActiveForm
    End Function

    Private Shared Function FindFocused(ByVal p As System.Windows.Forms.Control) As System.Windows.Forms.Control
        For Each c As System.Windows.Forms.Control In p.Controls
            If c.Focused Then Return c
            Dim r = FindFocused(c)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        If _steps.Count = 0 Then Return
        Dim stepToRun = _steps(0)()
        If stepToRun Is Nothing Then Return
        ' Taken off before it runs: a step that opens a dialog lets the next step run inside it,
        ' on a spare timer (Mono does not fire a timer again while its Tick runs).
        _steps.RemoveAt(0)
        Dim spare As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler spare.Tick, AddressOf Watch
        spare.Start()
        Try
            stepToRun()
        Catch ex As Exception
            _failure = ex
            _steps.Clear()
        Finally
            spare.Dispose()
        End Try
    End Sub

    ' Closes message boxes and stuck dialogs, and runs the next step.
    Private Sub Watch(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If f.GetType().Name.Contains("MessageBox") Then
                Messages.Add(f.Text & ": " & CStr(If(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(f), "")))
                f.Close()
                Return
            End If
        Next
        If Date.Now > _started.AddSeconds(20) Then
            _failure = If(_failure, New TimeoutException("dialog still open, steps left: " & _steps.Count & ", open: " & String.Join(",", System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).Select(Function(x) x.Name))))
            For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
                Try
                    f.Dispose()
                Catch
                End Try
            Next
            Return
        End If
        Tick(sender, e)
    End Sub

    ''' <summary>Stops the driver and rethrows what went wrong in a step.</summary>
    Public Sub Done()
        _timer.Dispose()
        _watchdog.Dispose()
        If _failure IsNot Nothing Then Throw New Exception("UI step failed: " & _failure.ToString() & " " & String.Join(" | ", Messages))
        If _steps.Count > 0 Then Throw New Exception("steps not run: " & _steps.Count & " " & String.Join(" | ", Messages))
    End Sub

    Private Shared Sub Shot(ByVal name As String)
        Dim dir = Environment.GetEnvironmentVariable("UI_SHOTS")
        If String.IsNullOrEmpty(dir) Then Return
        System.Diagnostics.Process.Start("import", "-window root """ & Path.Combine(dir, name & ".png") & """").WaitForExit()
    End Sub
End Class
