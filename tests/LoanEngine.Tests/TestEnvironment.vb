Option Strict Off
Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Runs every test's work on one UI thread, in a new machine's registry (a fresh HKLM folder, and
''' HKCU wiped under the test HOME that test.runsettings sets), and clicks the licence dialog's
''' own buttons when the code shows it.
''' </summary>
Public Module TestEnvironment
    Private ReadOnly mQueue As New BlockingCollection(Of Action)
    Private mThread As Thread
    ''' <summary>
    ''' The licence dialog's buttons that Answer presses, one each time the dialog shows, in order
    ''' ("Close" closes it), the last again if it shows once more (up to three times, then Cancel);
    ''' messages get their first button, input boxes get Typed.
    ''' </summary>
    Public LicenseButtons As String = "cmdTryIt"
    Public Typed As String = ""
    ''' <summary>The text of every message box shown during the last Run.</summary>
    Public Messages As New List(Of String)
    ''' <summary>When a click posted by Answer or Drive that has not yet begun was posted.</summary>
    Private mdtePosted As Date = Date.MinValue

    Public Sub Run(ByVal Work As Action)
        SyncLock mQueue
            If mThread Is Nothing Then
                Dim home As String = Environment.GetEnvironmentVariable("HOME")
                If home.EndsWith("loanengine-tests/home") AndAlso IO.Directory.Exists(home) Then IO.Directory.Delete(home, True)
                Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N")))
                mThread = New Thread(Sub()
                                         For Each a As Action In mQueue.GetConsumingEnumerable()
                                             a()
                                         Next
                                     End Sub)
                mThread.IsBackground = True
                mThread.SetApartmentState(ApartmentState.STA)
                mThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New ManualResetEvent(False)
            mQueue.Add(Sub()
                           Dim tmr As Windows.Forms.Timer = Answer(LicenseButtons.Split(","c))
                           ' An error inside a window's event fails the test rather than opening Mono's error dialog.
                           Dim onError As Threading.ThreadExceptionEventHandler = Sub(sender, e) If failure Is Nothing Then failure = e.Exception
                           AddHandler Windows.Forms.Application.ThreadException, onError
                           Try
                               Work()
                           Catch ex As Exception
                               If failure Is Nothing Then failure = ex
                           Finally
                               RemoveHandler Windows.Forms.Application.ThreadException, onError
                               tmr.Dispose()
                               done.Set()
                           End Try
                       End Sub)
            done.WaitOne()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' The window in front: the last one shown, unless a posted click has still to run (one that
    ''' went with its window is given up after a few seconds).
    ''' </summary>
    Private Function InFront() As Windows.Forms.Form
        If Now.Subtract(mdtePosted).TotalSeconds < 3 Then Return Nothing
        InFront = Nothing
        For Each shown As Windows.Forms.Form In Windows.Forms.Application.OpenForms
            If shown.Visible Then InFront = shown
        Next
    End Function

    ''' <summary>Runs Work on the window once this tick is over, as a user's next action.</summary>
    Private Sub Post(ByVal f As Windows.Forms.Form, ByVal Work As Action)
        mdtePosted = Now
        f.BeginInvoke(New Action(Sub()
                                     mdtePosted = Date.MinValue
                                     Work()
                                 End Sub))
    End Sub

    ''' <summary>Answers the licence dialog, its message boxes and input boxes as a user would.</summary>
    Private Function Answer(ByVal Buttons() As String) As Windows.Forms.Timer
        Dim intNext As Integer = 0
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        Messages.Clear()
        AddHandler tmr.Tick, Sub()
                                 Dim f As Windows.Forms.Form = InFront()
                                 If f Is Nothing Then
                                 ElseIf f.GetType().Name = "MessageBoxForm" Then
                                     Messages.Add(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                     Post(f, AddressOf CType(f.Controls(0), Windows.Forms.Button).PerformClick)
                                 ElseIf f.Name = "frmLicense" Then
                                     Dim strButton As String = If(intNext > Buttons.GetUpperBound(0) + 3, "cmdCancel", Buttons(Math.Min(intNext, Buttons.GetUpperBound(0))))
                                     intNext += 1
                                     If strButton = "Close" Then
                                         Post(f, AddressOf f.Close)
                                     Else
                                         Post(f, AddressOf CType(f.Controls.Find(strButton, True)(0), Windows.Forms.Button).PerformClick)
                                     End If
                                 ElseIf f.GetType() Is GetType(Windows.Forms.Form) AndAlso f.AcceptButton IsNot Nothing Then
                                     For Each c As Windows.Forms.Control In f.Controls
                                         If TypeOf c Is Windows.Forms.TextBox Then c.Text = Typed
                                     Next
                                     Post(f, AddressOf CType(f.AcceptButton, Windows.Forms.Button).PerformClick)
                                 End If
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>
    ''' Runs Steps one a tick on the window named WindowName while it is the one in front, filled
    ''' and not busy filling its lists, as a user acts on what is shown.
    ''' </summary>
    Public Sub Drive(ByVal WindowName As String, ByVal ParamArray Steps() As Action(Of Windows.Forms.Form))
        Dim intNext As Integer = 0
        Dim intIdle As Integer = 0
        Dim frmWaited As Windows.Forms.Form = Nothing
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 Dim f As Windows.Forms.Form = InFront()
                                 intIdle += 1
                                 ' A window that never gets ready in 30 seconds is closed, so the test fails instead of hanging.
                                 If intIdle > 150 Then
                                     tmr.Dispose()
                                     If f IsNot Nothing Then f.Hide()
                                     Exit Sub
                                 End If
                                 If f Is Nothing OrElse f.Name <> WindowName OrElse Not f.Enabled OrElse Filling(f) Then Exit Sub
                                 ' The windows fill themselves on their first Activated, which clears this flag.
                                 Dim fldFormLoad As Reflection.FieldInfo = f.GetType().GetField("mblnFormLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                 If fldFormLoad IsNot Nothing AndAlso CBool(fldFormLoad.GetValue(f)) Then
                                     ' Mono may activate a window before its Load ends, and then not again: after two
                                     ' seconds the test gives it the Activated it is waiting for.
                                     If frmWaited IsNot f Then frmWaited = f : intIdle = 0
                                     If intIdle = 10 Then f.GetType().GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, New Object() {EventArgs.Empty})
                                     Exit Sub
                                 End If
                                 If intNext > Steps.GetUpperBound(0) Then tmr.Dispose() : Exit Sub
                                 Dim stp As Action(Of Windows.Forms.Form) = Steps(intNext)
                                 intNext += 1
                                 intIdle = 0
                                 Post(f, Sub() stp(f))
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>True while a list of the window is hidden, as the windows hide one while they fill it.</summary>
    Private Function Filling(ByVal c As Windows.Forms.Control) As Boolean
        For Each child As Windows.Forms.Control In c.Controls
            If (TypeOf child Is Windows.Forms.ListView AndAlso Not child.Visible) OrElse Filling(child) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs a test that drives windows up to three times: under Xvfb, Mono may activate a window
    ''' before its Load ends, or lose a click to a window that is closing, now and then.
    ''' </summary>
    Public Sub Retry(ByVal Test As Action)
        For intTry As Integer = 1 To 3
            Try
                Test()
                Exit Sub
            Catch ex As Exception When intTry < 3
                Console.WriteLine("Retrying after: " & ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>What a later start of the program begins with: no licence check made in this process.</summary>
    Public Sub NewStart()
        ActiveXLicensing.gblnValidated = False
        ActiveXLicensing.gblnEvaluation = False
        ActiveXLicensing.LicenseForm = New frmLicense
    End Sub

    ''' <summary>A new, connected Access database with all tables, in a folder of its own.</summary>
    Public Function NewDatabase() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim server As New IDBServer
        server.CreateMDB(folder, "loans.mdb", True)
        Return IO.Path.Combine(folder, "loans.mdb")
    End Function
End Module
