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
    ''' ("Close" closes it), then Cancel; messages get their first button, input boxes get Typed.
    ''' </summary>
    Public LicenseButtons As String = "cmdTryIt"
    Public Typed As String = ""
    ''' <summary>The text of every message box shown during the last Run.</summary>
    Public Messages As New List(Of String)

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
                           Try
                               Work()
                           Catch ex As Exception
                               failure = ex
                           Finally
                               tmr.Dispose()
                               done.Set()
                           End Try
                       End Sub)
            done.WaitOne()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Answers the licence dialog, its message boxes and input boxes as a user would.</summary>
    Private Function Answer(ByVal Buttons() As String) As Windows.Forms.Timer
        Dim intNext As Integer = 0
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        Messages.Clear()
        AddHandler tmr.Tick, Sub()
                                 Dim f As Windows.Forms.Form = Nothing
                                 For Each shown As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                                     If shown.Visible Then f = shown
                                 Next
                                 If f Is Nothing Then
                                 ElseIf f.GetType().Name = "MessageBoxForm" Then
                                     Messages.Add(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                     f.BeginInvoke(New Action(AddressOf CType(f.Controls(0), Windows.Forms.Button).PerformClick))
                                 ElseIf f.Name = "frmLicense" Then
                                     Dim strButton As String = If(intNext <= Buttons.GetUpperBound(0), Buttons(intNext), "cmdCancel")
                                     intNext += 1
                                     If strButton = "Close" Then
                                         f.BeginInvoke(New Action(AddressOf f.Close))
                                     Else
                                         f.BeginInvoke(New Action(AddressOf CType(f.Controls.Find(strButton, True)(0), Windows.Forms.Button).PerformClick))
                                     End If
                                 ElseIf f.AcceptButton IsNot Nothing AndAlso f.Name <> "frmLicense" Then
                                     For Each c As Windows.Forms.Control In f.Controls
                                         If TypeOf c Is Windows.Forms.TextBox Then c.Text = Typed
                                     Next
                                     f.BeginInvoke(New Action(AddressOf CType(f.AcceptButton, Windows.Forms.Button).PerformClick))
                                 End If
                             End Sub
        tmr.Start()
        Return tmr
    End Function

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
