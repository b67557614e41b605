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
    ''' <summary>The button of the licence dialog that ClickWhenShown presses; Nothing presses none.</summary>
    Public LicenseButton As String = "cmdTryIt"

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
                           Try
                               ClickWhenShown()
                               Work()
                           Catch ex As Exception
                               failure = ex
                           Finally
                               done.Set()
                           End Try
                       End Sub)
            done.WaitOne()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Watches for the licence dialog and clicks LicenseButton on it.</summary>
    Private Sub ClickWhenShown()
        Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                                     If f.Name = "frmLicense" AndAlso f.Visible AndAlso LicenseButton IsNot Nothing Then
                                         tmr.Stop()
                                         CType(f.Controls.Find(LicenseButton, True)(0), Windows.Forms.Button).PerformClick()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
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
